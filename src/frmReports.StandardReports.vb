' Report actions for the reports form: writing indicator lists into a worksheet, checking a
' report's type, making sure a report's database matches the open one, running standard and
' advanced reports, and setting the toolbar for each tab. The two Check...ForConnection functions
' set the shared _DbConnection, _DbQuery and _DbUserPreference fields, and the viewer dialogs read
' them afterwards. A connection check must therefore run before a viewer is set up.
' LoadReportPresentation supplies the connection check for workbook reports with the presentation
' files embedded as worksheet shapes.
Imports System.IO
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports System.Data.OleDb
Imports GaltaRio.Lib.DI_LibDAL
Imports WizardAPI = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Wizard.API

Imports GaltaRio.UC
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations

Imports System.Resources

Imports SpreadsheetGear
Imports SpreadsheetGear.Windows.Forms
Imports SpreadsheetGear.Data

Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Wizard

Partial Public Class frmReports
    Inherits UC.DI_UCRTLControl.RTLForm

#Region "Variable Declaration"

#End Region   'Variable Declaration

#Region "Report generation"

    ''' <summary>
    ''' Reads a saved selection XML whose IUS table lists indicators, then writes their names into
    ''' the sheet starting at RowNum. RowNum is ByRef, so the caller gets back the first row after
    ''' the written block. The IUS table must have at least one row, because row 0 is read outside
    ''' the per-row Try to pick the header layout.
    ''' </summary>
    Private Sub GetIndicators(ByVal sFileName As String, ByRef sheet As Excel.Worksheet, ByRef RowNum As Integer)
        Dim cnt As Integer
        Dim dsdef As New DataSet
        dsdef.ReadXml(sFileName)

        ' Loads the whole IUS list once, so each composite row below is matched in memory with
        ' DataTable.Select instead of running one query per row.
        Dim Sql As String = goDIQueries.IUS.GetIUS([Lib].DI_LibDAL.Queries.FilterFieldType.NotSet, "", [Lib].DI_LibDAL.Queries.FieldSelection.Heavy)
        Dim dvres As DataView = goDIConnection.ExecuteDataTable(Sql).DefaultView
        cnt = 1

        ' A "||" in the first gid means rows hold indicator, unit and subgroup together, so a
        ' three-column header is used. This branch also moves down one row before the header,
        ' leaving a blank row above it.
        If dsdef.Tables("IUS").Rows(0)("IndicatorGid").ToString.Contains("||") = True Then
            RowNum = RowNum + 1
            With sheet
                .Range(.Cells(RowNum, cnt), .Cells(RowNum, cnt)).Value = "Indicator"
                .Range(.Cells(RowNum, cnt), .Cells(RowNum, cnt)).Font.Bold = True
                .Range(.Cells(RowNum, cnt + 1), .Cells(RowNum, cnt + 1)).Value = "Unit"
                .Range(.Cells(RowNum, cnt + 1), .Cells(RowNum, cnt + 1)).Font.Bold = True
                .Range(.Cells(RowNum, cnt + 2), .Cells(RowNum, cnt + 2)).Value = "Subgroup"
                .Range(.Cells(RowNum, cnt + 2), .Cells(RowNum, cnt + 2)).Font.Bold = True
            End With
            RowNum = RowNum + 1
        Else
            With sheet
                .Range(.Cells(RowNum, cnt), .Cells(RowNum, cnt)).Value = "Indicator"
                .Range(.Cells(RowNum, cnt), .Cells(RowNum, cnt)).Font.Bold = True
            End With
            RowNum = RowNum + 1
        End If
        Dim Indicator_ As String
        Dim Unit_ As String
        For Each rowdecimal As DataRow In dsdef.Tables("IUS").Rows
            ' The empty Catch skips any row that fails, such as one with fewer than five parts,
            ' missing columns, or a Decimal value that can't be read as a string. The loop then
            ' goes on with the next row.
            Try
                Indicator_ = rowdecimal.Item("IndicatorGID")
                Dim iDecimal As String = rowdecimal.Item("Decimal")
                Dim arrstr() As String
                If Indicator_.Contains("||") = True Then
                    ' Splitting on a single '|' turns "A||B||C" into A, empty, B, empty, C, which
                    ' is why indexes 0, 2 and 4 hold indicator, unit and subgroup.
                    arrstr = Indicator_.Split("|"c)
                    Dim Indicator As String = arrstr(0).Trim
                    Unit_ = arrstr(2).Trim
                    Dim Suburo As String = arrstr(4).Trim

                    ' Single quotes are doubled so names containing an apostrophe don't break the
                    ' filter expression. Only the first match is written, and with no match
                    ' nothing is written and RowNum stays put.
                    Dim drnew() As DataRow = dvres.Table.Select("Indicator_GId='" & Indicator.Replace("'", "''") & "' and Unit_gid='" & Unit_.Replace("'", "''") & "' and Subgroup_Val_GId='" & Suburo.Replace("'", "''") & "'")
                    If drnew.Length <> 0 Then
                        With sheet
                            .Range(.Cells(RowNum, cnt), .Cells(RowNum, cnt)).Value = drnew(0).Item("Indicator_Name")

                            .Range(.Cells(RowNum, cnt + 1), .Cells(RowNum, cnt + 1)).Value = drnew(0).Item("Unit_Name")
                            .Range(.Cells(RowNum, cnt + 2), .Cells(RowNum, cnt + 2)).Value = drnew(0).Item("Subgroup_Val")

                        End With
                        RowNum = RowNum + 1
                    End If
                Else
                    ' A plain indicator gid is looked up with its own query, and every returned
                    ' row gets its own line.
                    Sql = goDIQueries.Indicators.GetIndicator([Lib].DI_LibDAL.Queries.FilterFieldType.IndicatorGid, "'" & Indicator_.Replace("'", "''") & "'", [Lib].DI_LibDAL.Queries.FieldSelection.Heavy)
                    Dim dv As DataView = goDIConnection.ExecuteDataTable(Sql).DefaultView
                    For Each row As DataRowView In dv
                        With sheet
                            .Range(.Cells(RowNum, cnt), .Cells(RowNum, cnt)).Value = row.Item("Indicator_name")
                        End With
                        RowNum = RowNum + 1
                    Next

                End If
            Catch
            End Try
        Next
        With sheet
            ' The AutoFit always covers columns 1 to 3, from row 1 to the used-row count,
            ' whichever header layout was written.
            Dim LastRowNum As Integer = .UsedRange.Rows.Count
            .Range(.Cells(1, cnt), .Cells(LastRowNum, 3)).Columns.AutoFit()
        End With
    End Sub

    ''' <summary>
    ''' Returns True only when the first column of the first TypeInfo row is exactly "CAP" or "MDG".
    ''' An unreadable file, a missing table or an empty table all fall into the Catch and give
    ''' False.
    ''' </summary>
    Private Function IsValidReport(ByVal sFilename As String) As Boolean

        Try
            Dim ds As New DataSet

            ds.ReadXml(sFilename)
            Dim TypeInfo As String = ds.Tables("TypeInfo").Rows(0).Item(0).ToString()

            Select Case TypeInfo
                Case "CAP"
                    Return True
                Case "MDG"
                    Return True
                Case Else
                    Return False
            End Select

        Catch
            Return False
        End Try

    End Function

    '' Purpose: This method is used to return the report type of current custom report
    Private Function GetReportType() As String

        ' Each selected item's Tag is read as an XML path. With several items selected, the last
        ' one's Type wins, and with none selected the result is the empty string. If a read fails
        ' partway, the type from the last item read successfully is returned.
        Dim type As String = ""
        Try
            Dim ds As DataSet

            For Each lstitm As System.Windows.Forms.ListViewItem In lstCustomReportsList.SelectedItems

                ds = New DataSet

                ds.ReadXml(lstitm.Tag)
                type = ds.Tables("TypeInfo").Rows(0).Item("Type").ToString()

            Next

            Return type

        Catch
            Return type
        End Try

    End Function

    ''' <summary>
    ''' Checks the presentations embedded in a report workbook against the current connection. For
    ''' the first one that fails validation, the user can pick another database: OK takes the
    ''' dialog's connection, query and preferences, while Cancel resets them to the globals and
    ''' returns False. If every presentation validates, the shared fields are left as they were and
    ''' the result is True.
    ''' </summary>
    Private Function CheckReportDatabaseForConnection(ByVal report As String) As Boolean
        Dim _ret As Boolean = True
        Try
            Dim _workbook As IWorkbook = SpreadsheetGear.Factory.GetWorkbook(report)
            Dim moSpreadsheet As New WorkbookView(_workbook)
            Dim reportUrls(,) As String = LoadReportPresentation(report, moSpreadsheet)
            ' Rows past the last matched shape stay Nothing, and IsNullOrEmpty skips them.
            For i As Integer = 0 To reportUrls.GetLength(0) - 1
                If Not String.IsNullOrEmpty(reportUrls(i, 0)) AndAlso Not [Lib].DI_LibBAL.UI.Presentations.Presentation.ValidateConnection(goDIConnection, reportUrls(i, 0), _DbUserPreference.General.ShowExcel) Then
                    moDatabaseChange = New frmDatabaseChange()
                    moDatabaseChange.PresentationFilenamewithPath = reportUrls(i, 0)
                    If moDatabaseChange.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        _DbConnection = moDatabaseChange.DbConnection
                        _DbQuery = moDatabaseChange.DbQuery
                        _DbUserPreference = moDatabaseChange.DbUserPreference
                        _ret = True
                    Else
                        _DbConnection = goDIConnection
                        _DbQuery = goDIQueries
                        _DbUserPreference = goUserPreference
                        _ret = False
                    End If
                    ' Only one database-change prompt is shown per report, even if later
                    ' presentations would also fail.
                    Exit For
                End If
            Next i
            moSpreadsheet.Dispose()

        Catch ex As Exception
            _ret = False
        End Try

        Return _ret
    End Function

    ''' <summary>
    ''' Same check as the workbook version, but for a single table presentation file, whose stored
    ''' connection detail is validated. If Load returns Nothing, the result is True and the shared
    ''' connection fields are not touched.
    ''' </summary>
    Private Function CheckGalleryDatabaseForConnection(ByVal galleryFilePath As String) As Boolean

        Dim _ret As Boolean = True
        Try
            Dim _DbPresentation As [Lib].DI_LibBAL.UI.Presentations.Table.TablePresentation
            _DbPresentation = [Lib].DI_LibBAL.UI.Presentations.Table.TablePresentation.Load(galleryFilePath)
            If Not IsNothing(_DbPresentation) Then
                If Not [Lib].DI_LibBAL.UI.Presentations.Presentation.ValidateConnection(goDIConnection, _DbPresentation.UserPreference.Database.SelectedConnectionDetail) Then
                    moDatabaseChange = New frmDatabaseChange()
                    moDatabaseChange.PresentationFilenamewithPath = galleryFilePath
                    If moDatabaseChange.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        _DbConnection = moDatabaseChange.DbConnection
                        _DbQuery = moDatabaseChange.DbQuery
                        _DbUserPreference = moDatabaseChange.DbUserPreference
                        _ret = True
                    Else
                        _DbConnection = goDIConnection
                        _DbQuery = goDIQueries
                        _DbUserPreference = goUserPreference
                        _ret = False
                    End If
                End If
            End If
        Catch ex As Exception
            _ret = False
        End Try
        Return _ret

    End Function

#End Region 'Report generation

#Region "Standard Report"

    ''' <summary>
    ''' Builds a table with one row per shape on the active worksheet and five columns: path, top,
    ''' left, width and height, all as strings. Only shapes whose Name is an existing file are
    ''' stored, packed from row 0. For example, with three shapes where the second is not a file,
    ''' rows 0 and 1 are filled and row 2 stays Nothing. With no shapes, the upper bound is -1 and
    ''' the array is empty.
    ''' </summary>
    Private Function LoadReportPresentation(ByVal report As String, ByVal moSpreadsheet As WorkbookView) As String(,)
        ' The workbook lock is held while the shapes collection is enumerated and released just
        ' before returning.
        moSpreadsheet.GetLock()
        Dim url As String
        Dim presUrl(,) As String
        Dim i As Integer = 0
        url = String.Empty
        ReDim presUrl(moSpreadsheet.ActiveWorksheet.Shapes.Count - 1, 4)
        Dim shape As SpreadsheetGear.Shapes.IShape
        For Each shape In moSpreadsheet.ActiveWorksheet.Shapes
            url = shape.Name
            If Not String.IsNullOrEmpty(url) AndAlso IO.File.Exists(url) Then
                presUrl(i, 0) = url
                presUrl(i, 1) = Convert.ToString(shape.Top)
                presUrl(i, 2) = Convert.ToString(shape.Left)
                presUrl(i, 3) = Convert.ToString(shape.Width)
                presUrl(i, 4) = Convert.ToString(shape.Height)
                i += 1
            End If
        Next
        moSpreadsheet.ReleaseLock()
        Return presUrl
    End Function

#End Region   'Standard Report

#Region "Standard/Advanced Report Shared"

    ''' <summary>
    ''' Only .xml gallery reports can be edited. Unlike ExecuteStandardReport, this opens the stored
    ''' file itself rather than a temporary copy, and sets LaunchReportLayout so the viewer starts
    ''' in layout editing.
    ''' </summary>
    Private Sub EditReportLayout()
        If IO.Path.GetExtension(StandardReports(Convert.ToInt32(dgvStandardReport.SelectedID))) = ".xml" Then
            Dim report As String = StandardReports(Convert.ToInt32(dgvStandardReport.SelectedID))
            If CheckGalleryDatabaseForConnection(report) Then
                Dim _Viewer As New frmTable1()
                _Viewer.WizardMode = Presentations.Presentation.WizardMode.Presentation
                _Viewer.DbConnection = _DbConnection
                _Viewer.DbQuery = _DbQuery
                _Viewer.DbUserPreference = _DbUserPreference
                _Viewer.WizardMode = Presentations.Presentation.WizardMode.Presentation
                _Viewer.ReportName = report
                _Viewer.LaunchReportLayout = True
                _Viewer.PresentationPath = gsFldrGall
                _Viewer.ReportSelectionType = frmTable1.SelectionReportType.DataView
                _Viewer.ShowDialog()
                _Viewer.Dispose()
            End If
        End If
    End Sub

    Private Sub dgvStandardReport_ItemClicked(ByVal Id As String) Handles dgvStandardReport.ItemClicked
        ' Id is the grid's item id, converted to an index into StandardReports.
        ExecuteStandardReport(StandardReports(Convert.ToInt32(Id)))
    End Sub

    Private Sub dgvAdvancedReport_ItemClicked(ByVal Id As String) Handles dgvAdvancedReport.ItemClicked
        ' The ShowExcel preference decides whether an advanced report opens in an outside
        ' application or in the built-in viewer, which is disposed once it closes.
        If goUserPreference.General.ShowExcel Then
            RunApplication(AdvancedReports(Convert.ToInt32(Id)))
        Else
            Dim rViewer As New frmReportView()
            rViewer.ReportFileWPath = AdvancedReports(Convert.ToInt32(Id))
            rViewer.ShowDialog()
            rViewer.Dispose()
        End If
    End Sub

    Private Sub ExecuteStandardReport(ByVal reportFilePath As String)
        ' The report is copied, overwriting any earlier copy, to Temp under the stock folder with
        ' the same file name. The settings dialog and viewer then work on the copy and leave the
        ' stored report untouched. Reports with the same file name share one temp path.
        Dim tmpPath As String = Path.Combine(gsFldrStock, "Temp\" + Path.GetFileName(reportFilePath))
        Try
            File.Copy(reportFilePath, tmpPath, True)
            If CheckGalleryDatabaseForConnection(tmpPath) Then
                Dim oFRS As New frmReportSettings
                oFRS.DbConnection = _DbConnection
                oFRS.DbQuery = _DbQuery
                oFRS.DbUserPreference = _DbUserPreference
                oFRS.ReportFilenameWPath = tmpPath
                ' The viewer opens only when the settings dialog returns OK.
                If oFRS.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Dim gViewer As New frmTable1()
                    gViewer.WizardMode = Presentations.Presentation.WizardMode.Presentation
                    gViewer.DbConnection = _DbConnection
                    gViewer.DbQuery = _DbQuery
                    ' Takes its preferences from the settings dialog rather than
                    ' _DbUserPreference, so the choices made there apply to the displayed report.
                    gViewer.DbUserPreference = oFRS.DbUserPreference
                    gViewer.WizardMode = Presentations.Presentation.WizardMode.Presentation
                    gViewer.ReportName = tmpPath ' This is the name of the Standard report
                    gViewer.PresentationPath = gsFldrGall
                    gViewer.ReportSelectionType = frmTable1.SelectionReportType.DataView
                    gViewer.ShowDialog()
                    gViewer.Dispose()
                End If
                oFRS.Dispose()
            End If
        Catch ex As Exception
            ' Any failure, including the file copy, is shown to the user as a message box instead
            ' of being raised further.
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region 'Standard/Advanced Report Shared

#Region "Tab Change Event"

    Private Sub RtlTCReports_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RtlTCReports.SelectedIndexChanged
        SetReportToolbar()
    End Sub

    ''' <summary>
    ''' On tab 0, Add, Preview and Print are off, and Edit, Display and Remove are on only when
    ''' standard reports exist. On tab 1, Add is on, Print stays off, and the rest follow whether
    ''' advanced reports exist. Any other tab changes nothing, so the buttons keep the previous
    ''' tab's state.
    ''' </summary>
    Private Sub SetReportToolbar()

        If RtlTCReports.SelectedIndex = 0 Then

            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Add).Enabled = False
            If StandardReports.Count > 0 Then
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Edit).Enabled = True
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Display).Enabled = True
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Remove).Enabled = True
            Else
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Edit).Enabled = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Display).Enabled = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Remove).Enabled = False
            End If
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Custom_Preview).Enabled = False
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Print).Enabled = False
        ElseIf RtlTCReports.SelectedIndex = 1 Then
            ' Advanced Reports
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Add).Enabled = True
            If AdvancedReports.Count > 0 Then
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Edit).Enabled = True
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Display).Enabled = True
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Remove).Enabled = True
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Custom_Preview).Enabled = True
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Print).Enabled = False
            Else
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Edit).Enabled = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Display).Enabled = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Remove).Enabled = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Custom_Preview).Enabled = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Print).Enabled = False
            End If
        ElseIf RtlTCReports.SelectedIndex = 2 Then
            'Template
        End If
    End Sub

#End Region   'Tab Change Event

End Class
