' Builds export files from a data view or from the user's selection and opens the result.
' ExportDataValue picks a file name in the Temp folder under gsFldrStock based on the export type,
' and deletes any file already at that path. It then writes the file through DIExport, the SDMX
' Utility or DataTable.WriteXml, and launches it if it now exists. The DES type takes its own
' route through Export_DES, which asks for a path, runs under the en-US culture and opens its own
' output. Export_XML saves a trimmed copy of the user selection, and ExportDatabase passes the
' current selection to DIExport.ExportDatabase.
Imports GaltaRio.Lib.DI_LibBAL.Export
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports system.io
Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms.Application
Imports System.Data
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibSDMX

Module ExportData
    ''' <summary>
    ''' Callers pass these values to ExportDataValue. CSV, HTML and XLS reach
    ''' DIExport.ExportDataView with a matching DIExportOutputType, while PDF, SDMX, XML and DES
    ''' each have their own branch in the export step.
    ''' </summary>
    Friend Enum DIExportType
        XLS = 1
        XML = 2
        PDF = 3
        HTML = 4
        CSV = 5
        MDB = 6
        DES = 7
        SDMX = 8
    End Enum

    ''' <summary>
    ''' Works in two passes over exportType. The first pass fixes the output path and the output
    ''' type (and runs DES outright). After stale files are deleted, the second pass writes the
    ''' file. Any exception in either pass ends the sub without a message.
    ''' </summary>
    Friend Sub ExportDataValue(ByVal exportDataView As DataView, ByVal exportType As DIExportType)

        Dim sFileWPath As String = String.Empty
        Dim enExportType As DIExportOutputType

        ' These fonts are assigned only in the PDF branch and read only by the PDF export.
        Dim fntForMediaMask1 As System.Drawing.Font
        Dim fntForMediaMask2 As System.Drawing.Font

        Dim oDIExpMain As New DIExport

        'get path to store the resultant file
        Dim sFldr As String = Path.Combine(gsFldrStock, "Temp")

        Try

            ' Each file name gets a stamp from GetDateTimeStamp, so exports made in different
            ' seconds do not collide. SDMX uses a fixed name, and DES leaves sFileWPath empty.
            Select Case exportType
                Case DIExportType.CSV
                    'create a unique csv filename
                    sFileWPath = sFldr & "\" & "Export_CSV_" & GetDateTimeStamp() & ".CSV"
                    enExportType = DIExportOutputType.CSV

                Case DIExportType.HTML
                    'create a unique html filename
                    sFileWPath = sFldr & "\" & "Export_HTML_" & GetDateTimeStamp() & ".html"
                    enExportType = DIExportOutputType.HTML

                Case DIExportType.PDF
                    'create a unique pdf filename
                    sFileWPath = sFldr & "\" & "Export_PDF_" & GetDateTimeStamp() & ".pdf"
                    enExportType = DIExportOutputType.PDF

                    ' The first font is two points larger than the user's language font. The
                    ' second matches it exactly.
                    fntForMediaMask1 = New System.Drawing.Font(goUserPreference.Language.FontName, goUserPreference.Language.FontSize + 2, goUserPreference.Language.FontStyle)
                    fntForMediaMask2 = New System.Drawing.Font(goUserPreference.Language.FontName, goUserPreference.Language.FontSize, goUserPreference.Language.FontStyle)

                Case DIExportType.XLS
                    'create a unique xls filename
                    sFileWPath = sFldr & "\" & "Export_XLS_" & GetDateTimeStamp() & ".xls"
                    enExportType = DIExportOutputType.XLS

                Case DIExportType.DES
                    ' DES is exported here rather than in the second Select. The thread culture is
                    ' switched to en-US for the whole spreadsheet export.
                    Dim appThread As Thread = System.Threading.Thread.CurrentThread
                    Dim originalCulture As CultureInfo = appThread.CurrentCulture
                    Try
                        appThread.CurrentCulture = New CultureInfo("en-US")
                        Export_DES()
                    Finally

                        ' Sits in Finally so the user's culture comes back even if Export_DES
                        ' throws.
                        appThread.CurrentCulture = originalCulture

                    End Try

                Case ExportData.DIExportType.SDMX
                    ' Every SDMX export reuses this one name, so the delete step below removes the
                    ' previous output before a new one is written.
                    sFileWPath = sFldr & "\" & "SDMX_Data.xml"

                Case DIExportType.XML
                    sFileWPath = sFldr & "\" & "Export_XML_" & GetDateTimeStamp() & ".xml"

            End Select
            'delete any existing file for the same name
            Try
                ' When the path is empty (DES), File.Exists returns False and nothing is deleted.
                ' If an old file cannot be deleted, the export is abandoned instead of writing
                ' over it.
                If File.Exists(sFileWPath) Then File.Delete(sFileWPath)
            Catch ex As Exception
                Exit Sub
            End Try

            'perform the actual export
            Select Case exportType

                Case DIExportType.PDF

                    ' gsFldrAdaptaionImages is concatenated directly, so it must already end with
                    ' a path separator.
                    Dim sLogoFileWPath As String = gsFldrAdaptaionImages & "logos\" & "adaptation_logo.png"

                    ' The PDF's source label is the file name of the selected database, without
                    ' its folder.
                    Dim sSource As String = Path.GetFileName(goUserPreference.Database.SelectedConnectionDetail.DbName)

                    'export the data to the pdf
                    DIExport.ExportDataViewToPDF(exportDataView, gbRTL, sLogoFileWPath, sSource, fntForMediaMask1, _
                                                 fntForMediaMask2, System.Drawing.ColorTranslator.FromHtml(goUserPreference.General.GlobalColor), sFileWPath)

                Case ExportData.DIExportType.SDMX

                    Dim oUtility As New GaltaRio.Lib.DI_LibSDMX.Utility


                    ' GenerateDataML takes the folder and the file name separately, so the file
                    ' lands at sFileWPath.
                    oUtility.GenerateDataML(exportDataView.ToTable, sFldr, System.IO.Path.GetFileName(sFileWPath))

                Case DIExportType.XML
                    'save the export data view to the XML format
                    exportDataView.ToTable.WriteXml(sFileWPath)

                ' The DES file was already written in the first Select. This empty case keeps it
                ' out of Case Else.
                Case DIExportType.DES

                Case Else
                    'export the data to the specified output format
                    DIExport.ExportDataView(exportDataView, gbRTL, Nothing, Nothing, System.Drawing.ColorTranslator.FromHtml(goUserPreference.General.GlobalColor), enExportType, sFileWPath)

            End Select

            'if file was not created then dont open excel\pdf etc file
            If Not String.IsNullOrEmpty(sFileWPath) AndAlso Not File.Exists(sFileWPath) = False Then

                ' Reached only when a path was set and the file exists, because Not binds looser
                ' than =, making the test equal to File.Exists. Both branches launch the file.
                If Not goUserPreference.General.ShowExcel And (exportType = DIExportType.XLS Or exportType = DIExportType.DES) Then
                    [Global].RunApplication(sFileWPath)
                Else
                    [Global].RunApplication(sFileWPath)
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' --------------------------------------------------------------------------------
    ''' <summary> 
    ''' 	Returns a string of date time stamp
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Private Function GetDateTimeStamp() As String

        ' Zero-pads month, day, four-digit year, hour, minute and second, then joins them into a
        ' 14-character string. For example, month 3 becomes "03". The resolution is one second.
        Dim dtNow As DateTime = DateTime.Now
        Dim sTimeStamp() As String = New String(5) {}
        Dim nMonth As Integer
        Dim nDay As Integer
        Dim nYear As Integer
        Dim nHour As Integer
        Dim nMinute As Integer
        Dim nSecond As Integer

        nMonth = dtNow.Month
        nDay = dtNow.Day
        nYear = dtNow.Year
        nHour = dtNow.Hour
        nMinute = dtNow.Minute
        nSecond = dtNow.Second

        sTimeStamp(0) = nMonth.ToString("00")
        sTimeStamp(1) = nDay.ToString("00")
        sTimeStamp(2) = nYear.ToString("0000")
        sTimeStamp(3) = nHour.ToString("00")
        sTimeStamp(4) = nMinute.ToString("00")
        sTimeStamp(5) = nSecond.ToString("00")

        GetDateTimeStamp = String.Concat(sTimeStamp)

    End Function
    ''' --------------------------------------------------------------------------------
    ''' <summary> 
    ''' 	Exports the filtered data of the open database to a data entry spreadsheet
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Private Sub Export_DES()

        ' Starts False, so the dialog is always shown. Cancelling exits without opening anything.
        Dim bExported As Boolean
        Dim oDIExpMain As New DIExport

        'filename with path
        Dim sDBNameWPath As String = ""

        If bExported = False Then

            Dim sfd As New SaveFileDialog
            ' The dialog suggests "Data_" plus the database name without its extension, with an
            ' .xls extension.
            sfd.InitialDirectory = "C:\GaltaRio\Spreadsheets"
            sfd.Filter = "Microsoft Excel Files(*.xls)|*.xls"
            sfd.FileName = "Data_" & IO.Path.GetFileNameWithoutExtension(goUserPreference.Database.SelectedConnectionDetail.DbName) & ".xls"
            If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then

                sDBNameWPath = sfd.FileName
                bExported = True

                Dim dataTableLcl As System.Data.DataTable
                ' ToTable builds a new table from the main table's current default view. The
                ' footnote and sector rows added below therefore go into this table only.
                dataTableLcl = goDIDataView.MainDataTable.DefaultView.ToTable()

                'add footnote in end of data table
                Call DIExport.AddFootNoteInDataTable(dataTableLcl, goDIConnection, goDIQueries)

                'add sector classification system
                Call DIExport.AddSectorClassInDataTable(dataTableLcl, goDIConnection, goDIQueries)
                
                ' The filled table's own default view is what gets written to the path the user
                ' chose.
                oDIExpMain.ExportDataEntrySpreadsheet(True, dataTableLcl.DefaultView, True, Nothing, sDBNameWPath, gsLanguageFilePath)


                dataTableLcl = Nothing

            Else
                Exit Sub
            End If

        End If

        ' The spreadsheet is opened only after a path was chosen and the export call returned.
        If bExported = True Then [Global].RunApplication(sDBNameWPath)

    End Sub
    ''' <summary>
    ''' Returns True only when a selection file was saved. It returns False straight away when all
    ''' four flags are False, when the name form gives back an empty name, or when an error is
    ''' shown.
    ''' </summary>
    Friend Function Export_XML(ByVal exportIndicator As Boolean, ByVal exportArea As Boolean, ByVal exportTime As Boolean, ByVal exportSource As Boolean) As Boolean
        Dim bExportDone As Boolean = False
        If Not exportIndicator And Not exportArea And Not exportTime And Not exportSource Then Exit Function

        Try
            Dim sSelectionFile As String = String.Empty

            ' Get File name from user
            Dim frm As New frmGetFileName
            ' The form is modal, and its sFileName is read after it closes; an empty value means
            ' nothing is saved.
            frm.ShowDialog()
            sSelectionFile = frm.sFileName
            frm = Nothing

            If Not String.IsNullOrEmpty(sSelectionFile) Then
                ' Append XML extension
                sSelectionFile = sSelectionFile & ".xml"

                ' All edits go to the object returned by Clone, not to
                ' goUserPreference.UserSelection itself.
                Dim oUserSel As GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection = CType(goUserPreference.UserSelection.Clone(), GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection)

                ' Data view filters are reset, and each unchecked dimension has both its NId list
                ' and its GId or name list cleared before the GIds are rebuilt from the NIds.
                oUserSel.DataViewFilters.Reset()
                If exportIndicator = False Then
                    oUserSel.IndicatorNIds = String.Empty
                    oUserSel.IndicatorGIds = String.Empty
                End If
                If exportArea = False Then
                    oUserSel.AreaNIds = String.Empty
                    oUserSel.AreaIds = String.Empty
                End If
                If exportTime = False Then
                    oUserSel.TimePeriodNIds = String.Empty
                    oUserSel.TimePeriods = String.Empty
                End If
                If exportSource = False Then
                    oUserSel.SourceNIds = String.Empty
                    oUserSel.SourceNames = String.Empty
                End If

                ' Update Global Ids
                oUserSel.UpdateGIdsFromNIds(goDIConnection, goDIQueries)
                ' ".xml" was appended to the user's name, and the file is written into the
                ' selection folder.
                oUserSel.Save(Path.Combine(gsFldrSelection, sSelectionFile))
                bExportDone = True

            End If

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
        Export_XML = bExportDone
    End Function
    ''' --------------------------------------------------------------------------------
    ''' <summary> 
    ''' Exports the Database
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Friend Sub ExportDatabase(ByVal sourceDBConnection As DIConnection, ByVal sourceDIQueries As DIQueries, _
                                ByVal maintainTemplate As Boolean, ByVal destinationDBNameWPath As String)
        ' Does nothing when no source connection is given. Errors are shown to the user, not
        ' rethrown, and the Temp folder matches the one ExportDataValue uses.
        If Not IsNothing(sourceDBConnection) Then
            Try
                DIExport.ExportDatabase(goUserPreference.UserSelection, sourceDBConnection, sourceDIQueries, maintainTemplate, _
                 destinationDBNameWPath, Path.Combine(gsFldrStock, "Temp"))
            Catch ex As Exception
                ShowErrorMessage(ex)
            End Try
        End If
    End Sub
End Module
