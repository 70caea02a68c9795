' Refreshes a saved table, graph or map presentation workbook, or a report workbook that embeds
' such presentations as named pictures, for a new area, indicator (IUS), time period or
' most-recent-data choice. Loading reads each presentation's stored selection to preset the
' combos, and enables the area or IUS combo only when every linked presentation agrees on one
' value. Save regenerates a gallery file once, or once per area or indicator chosen in the
' advanced dialogs. For a report it copies or updates the workbook, runs RefreshPresentation for
' each ImageInfo row and then swaps that row's picture. The steps share form fields such as
' ImageInfo, AreaNId, SingleIUS, the RefreshedPresentation names and TP, GP and CurrentMap, so
' they depend on the order Load, then combo or dialog choice, then Save. Many Excel calls switch
' the thread culture to en-US and restore it in a Finally block.
Imports System.Globalization
Imports System.Threading
Imports System.IO
Imports SpreadsheetGear
Imports SpreadsheetGear.Shapes
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports GaltaRio.Lib
Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild
Imports GaltaRio.UC.DI_UCRTLControl

Public Class frmPresentationRefresh

#Region "Declaration"

    ''' <summary>
    ''' Shared captions read from the language file by ApplyLanguageSettings at load. FillArea,
    ''' FillTimePeriod, GetIUS, UpdateIndicatorCombo and the graph steps of RefreshPresentation read
    ''' them, so they must be filled before any of those run. Because they are Shared, the last form
    ''' instance to load sets them for all instances.
    ''' </summary>
    Private Class LanguageString
        Public Shared AREA As String = String.Empty
        Public Shared SELECT_AREA As String = String.Empty
        Public Shared FIRSTYEAR As String = String.Empty
        Public Shared LASTEYEAR As String = String.Empty
        ''' <summary>
        ''' GRAPH is the sheet name looked up in a generated graph workbook, and also the sheet
        ''' label passed to clsExcel.DefineChartRange.
        ''' </summary>
        Public Shared GRAPH As String = String.Empty
        Public Shared INDICATOR As String = String.Empty
        Public Shared UNIT As String = String.Empty
        Public Shared SUBGROUP As String = String.Empty
    End Class

    ''' <summary>
    ''' The two selections a linked presentation is checked on. The public ValidateDynamicReport
    ''' walks every value of this enum. The private overload and ValidateField send any value other
    ''' than Area down their IUS branch, so a new member would get IUS handling.
    ''' </summary>
    Public Enum FieldType

        Area = 0
        IUS = 1

    End Enum

    ''' <summary>
    ''' Records which action started the save. RefreshPresentation shows its failure box only for
    ''' Save and SaveAs. SavePresentationIntoGallery derives a new file name for Advance or for any
    ''' report, while a plain gallery Save or SaveAs writes over the source's own name.
    ''' </summary>
    Public Enum SaveFrom

        Save = 0
        SaveAs = 1
        Advance = 2
    End Enum

    Public Shadows Event PresentationSave As GalleryPresentationSaveDelegate
    ''' <summary>
    ''' SavePresentationIntoGallery raises AddPresentationToGallery with the key the gallery
    ''' database returns for a saved file. RefreshFormClosing is raised at the end of FormClosing
    ''' with that event's sender and arguments.
    ''' </summary>
    Public Shadows Event AddPresentationToGallery As AddPresentationToGalleryDelegate
    Public Shadows Event RefreshFormClosing As EventHandler

#Region " Properties ..."
    ''' <summary>
    ''' The workbook being refreshed: a single presentation for Gallery, or the report for Report.
    ''' Load reads it, Save refreshes it, and btnSaveAs_Click points it at the new copy before
    ''' saving.
    ''' </summary>
    Private _FilePath As String = String.Empty
    Public Property FilePath() As String
        Get
            Return _FilePath
        End Get
        Set(ByVal Value As String)
            _FilePath = Value
        End Set
    End Property

    Private _OutputFolderPath As String = String.Empty
    Public Property OutputFolderPath() As String
        Get
            Return _OutputFolderPath
        End Get
        Set(Value As String)
            _OutputFolderPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Chooses the whole path through the form. With Report, FilePath is opened into
    ''' moAdvanceReportSpreadSheet at load and Save goes to RefreshReportThumbnail. With Gallery,
    ''' the file is loaded through AddPresentation and Save refreshes it alone. Load reads this
    ''' value, so it has to be set before the form is shown.
    ''' </summary>
    Private _RefreshFileType As [Global].ReplicateType
    Public Property RefreshFileType() As [Global].ReplicateType
        Get
            Return _RefreshFileType
        End Get
        Set(Value As [Global].ReplicateType)
            _RefreshFileType = Value
        End Set
    End Property

    Private _Spreadsheet As SpreadsheetGear.Windows.Forms.WorkbookView = New SpreadsheetGear.Windows.Forms.WorkbookView
    Public Property Spreadsheet() As SpreadsheetGear.Windows.Forms.WorkbookView
        Get
            Return _Spreadsheet
        End Get
        Set(ByVal Value As SpreadsheetGear.Windows.Forms.WorkbookView)
            _Spreadsheet = Value
        End Set
    End Property

    ''' <summary>
    ''' Connection used by every query and presentation load in this form. It starts as the global
    ''' connection, and the write-only setter lets a caller switch databases before the form loads.
    ''' The query and user-preference fields below follow the same pattern.
    ''' </summary>
    Private _DbConnection As GaltaRio.Lib.DI_LibDAL.Connection.DIConnection = goDIConnection
    Public WriteOnly Property DbConnection() As GaltaRio.Lib.DI_LibDAL.Connection.DIConnection
        Set(Value As GaltaRio.Lib.DI_LibDAL.Connection.DIConnection)
            _DbConnection = Value
        End Set
    End Property

    Private _DbQuery As DIQueries = goDIQueries
    Public WriteOnly Property DbQuery() As DIQueries
        Set(Value As DIQueries)
            _DbQuery = Value
        End Set
    End Property

    Private _DbUserPreference As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference = goUserPreference
    Public WriteOnly Property DbUserPreference() As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference
        Set(Value As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference)
            _DbUserPreference = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Mask folder handed to the table, graph and map initialisation, and to the map's data view,
    ''' in RefreshPresentation.
    ''' </summary>
    Dim MaskFolderPath As String = Path.Combine(gsFldrFileTemplates, "Metadata\Mask")
    ''' <summary>
    ''' Temporary folder where RefreshPresentation generates each refreshed workbook before
    ''' SavePresentationIntoGallery copies it beside its source. CopyExcelObjects and
    ''' CopySpreadsheetGearObjects also write the report's replacement pictures here.
    ''' </summary>
    Dim msFldrTemp As String = Path.Combine(gsFldrStock, "Temp")
#End Region

    ' Handling for 2 IUS Selection Problem
    Dim SingleIUS As Boolean = False
    Dim MostRecentData As Boolean = False

    ''' <summary>
    ''' One row per linked presentation, all values held as strings: 0 path, 1 top, 2 left, 3 width,
    ''' 4 height of its picture. RefreshReportThumbnail fills it from the report's shapes, and Save
    ''' gives a gallery file one row with zero geometry. RefreshPresentation, CopyExcelObjects,
    ''' CopySpreadsheetGearObjects and InsertBlankImage read a row by index.
    ''' </summary>
    Private ImageInfo(0, 0) As String

    ''' <summary>
    ''' Display text of the chosen periods, joined with {[#]}. GetSelectedTimePeriodNIds sets it as
    ''' a side effect, and UpdateUserSelection copies it into the selection.
    ''' </summary>
    Private TimePeriod As String = String.Empty
    ''' <summary>
    ''' Filled from the advanced dialogs and keyed by NId; indicator values have the form
    ''' Indicator_{#}_Unit_{#}_Subgroup. When either dictionary holds entries, Save and
    ''' RefreshReportThumbnail produce one file per entry instead of refreshing once, with areas
    ''' taking precedence.
    ''' </summary>
    Private SelectedArea As Dictionary(Of Integer, String)
    Private SelectedIndicator As Dictionary(Of Integer, String)

    ''' <summary>
    ''' The area name already present in the file names. SavePresentationIntoGallery and the report
    ''' loop replace it, compared in lower case, with the new area's name. When it is empty the
    ''' indicator-based name is used instead, so the indicator paths clear it first.
    ''' </summary>
    Dim RefreshedPresentationAreaName As String = String.Empty
    Dim RefreshedPresentationIndicatorName As String = String.Empty
    Dim SelectedPresentationPath As String = String.Empty
    Dim Generating As String = "Generating"
    ''' <summary>
    ''' The area to apply, as text; an empty or non-positive value means the stored area is kept.
    ''' cmbArea_SelectedIndexChanged, the batch loops and the single area refresh set it, and the
    ''' single refresh clears it afterwards.
    ''' </summary>
    Dim AreaNId As String = String.Empty
    Dim IndicatorNId As String = String.Empty

    Dim moSpreadSheet As New SpreadsheetGear.Windows.Forms.WorkbookView
    ''' <summary>
    ''' While True, cmbArea_SelectedIndexChanged leaves AreaNId alone, so rebinding or clearing the
    ''' combo's data source does not overwrite the area being applied.
    ''' </summary>
    Dim SupressComboSelectedIndexChangeEvent As Boolean = False
    ''' <summary>
    ''' Registers saved files in the gallery database from SavePresentationIntoGallery.
    ''' </summary>
    Dim UpdatePresentationDb As New GalleryDBBuild
    Dim msMaskFolder As String = Path.Combine(gsFldrFileTemplates, "Metadata\Mask")

    ' Preserve Dimension of saved graph
    Dim ImageAspectRatio As Single = 1

    ' To define which save functionality is getting called. Appropriate Dialogs to be called according to save type
    Dim PresentationSaveCall As SaveFrom = SaveFrom.Save
    ''' <summary>
    ''' Extension of every thumbnail and captured picture. A presentation's thumbnail is its base
    ''' name plus this extension, in the same folder.
    ''' </summary>
    Private Const THUMBNAIL_EXTENSION As String = ".jpg"

    ' Presence Of Most Recent Data in Report.
    Dim ReportMRD As New List(Of Boolean)
    ''' <summary>
    ''' Name of the map picture RefreshPresentation writes to the Temp folder when Excel is off.
    ''' GetPresentationThumbnail reads that file back for a map thumbnail, so a map refresh must run
    ''' before its thumbnail is made.
    ''' </summary>
    Dim ImageFileName As String = String.Empty

    ''' <summary>
    ''' Progress counters. RefreshCount goes up by one per area or indicator handled, and dividing
    ''' it by TotalRefreshCount gives the percentage; for example, 3 of 4 gives 75.
    ''' </summary>
    Dim TotalRefreshCount As Integer = 0
    Dim RefreshCount As Integer = 0

    ''' <summary>
    ''' Presentation objects of the refresh in progress. AddPresentation and RefreshPresentation
    ''' load them, and RefreshPresentation disposes and clears the one it used before returning.
    ''' </summary>
    Dim TP As Table.TablePresentation = Nothing
    Dim GP As Graph.GraphPresentation = Nothing
    Dim CurrentMap As Map.Map = Nothing
    ''' <summary>
    ''' Progress window shown by ShowProgressBar. Its rows carry the count, the current area or
    ''' indicator, the output name and, on failure, the failure text.
    ''' </summary>
    Dim ProgressControl As New UC.DI_UCProgessControl.ProgressFrom

    ''' <summary>
    ''' View over the report workbook, created at load for reports only. Each use wraps workbook
    ''' access in GetLock and ReleaseLock, and the batch loops swap its ActiveWorkbook to each
    ''' copied report.
    ''' </summary>
    Private moAdvanceReportSpreadSheet As SpreadsheetGear.Windows.Forms.WorkbookView

#Region " Form Events ..."
    ''' <summary>
    ''' Disposes the report views, then closes any Excel workbook and the Excel application hosted
    ''' in the main window's panel, ignoring failures. It finally raises RefreshFormClosing. Every
    ''' save ends here, because btnSave_Click closes the form.
    ''' </summary>
    Private Sub frmPresentationRefresh_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If (RefreshFileType = [Global].ReplicateType.Report) Then
            If RefreshFileType = [Global].ReplicateType.Report AndAlso Not IsNothing(moAdvanceReportSpreadSheet) Then
                moAdvanceReportSpreadSheet.Dispose()
            End If

            moSpreadSheet.Dispose()
        End If

        Try
            ' Excel exists only when the ShowExcel preference started it, so both objects are
            ' checked first.
            If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                goExcel.CloseWorkbook()
                goExcel.CloseExcelApplication(goFrmMain.pnlExcelParent.Handle)
            End If

        Catch ex As Exception
        End Try
        RaiseEvent RefreshFormClosing(sender, e)
    End Sub
    ''' <summary>
    ''' The order of steps matters. Captions are loaded before the combos are filled, the report
    ''' workbook is opened before ValidateDynamicReport reads its shapes, and the IUS list is bound
    ''' before ValidateDynamicReport sets cmbIUS.Value. For a gallery file, AddPresentation presets
    ''' the combos from its stored selection, and ValidateDynamicReport then overrides them with
    ''' whatever the file agrees on.
    ''' </summary>
    Private Sub frmPresentationRefresh_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ApplyLanguageSettings()
        If RefreshFileType = [Global].ReplicateType.Report Then

            Try
                ' A report that cannot be opened ends the form at once; Exit Sub keeps the rest of
                ' Load from running on a closed form.
                Dim WorkBook As IWorkbook = Factory.GetWorkbook(Me._FilePath)
                moAdvanceReportSpreadSheet = New SpreadsheetGear.Windows.Forms.WorkbookView(WorkBook)
            Catch ex As Exception
                ShowErrorMessage(ex)
                Me.Close()
                Exit Sub
            End Try

        Else
            AddPresentation(Me._FilePath)
        End If

        Me.Text = Path.GetFileName(Me._FilePath)
        ' Only maps keep legends; RefreshPresentation passes this box's state to Map.Initialize.
        If Presentation.GetPresentationType(Me._FilePath) = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Map Then
            Me.chkPreserveLegends.Enabled = True
        Else
            Me.chkPreserveLegends.Enabled = False
        End If
        ' Binding here leaves both year combos on their placeholder row 0, which
        ' GetSelectedTimePeriodNIds reads as no time change.
        FillTimePeriod()

        GetIUS()
        ' Runs the Area and IUS checks, which also fill ReportMRD with one flag per presentation
        ' per pass.
        ValidateDynamicReport((Me._FilePath))

        ' Sets the MRD box from ReportMRD: Checked when the first flag is set and all flags agree,
        ' Indeterminate when they differ, Unchecked when none is set. For example, True, True
        ' gives Checked. True, False gives Checked and then Indeterminate. False, True stays
        ' Unchecked at the first flag and becomes Indeterminate at the second. Once Indeterminate
        ' it stays so, and UpdateUserSelection then keeps each presentation's own setting.
        If (RefreshFileType = [Global].ReplicateType.Report) Then
            Me.chkMRD.CheckState = CheckState.Unchecked
            For i As Integer = 0 To Me.ReportMRD.Count - 1
                If i = 0 AndAlso Me.ReportMRD(i) Then
                    Me.chkMRD.CheckState = CheckState.Checked
                ElseIf i > 0 And Me.chkMRD.CheckState = CheckState.Unchecked AndAlso Me.ReportMRD(i) Then
                    Me.chkMRD.CheckState = CheckState.Indeterminate
                ElseIf (Me.chkMRD.CheckState = CheckState.Checked AndAlso Not Me.ReportMRD(i)) Then
                    Me.chkMRD.CheckState = CheckState.Indeterminate
                End If
            Next
        End If
    End Sub
#End Region

#Region " Private Function"

#Region " Fill Functions ..."
    ''' <summary>
    ''' Lists all areas on the same level as the given one and selects it. The level comes from the
    ''' area's own row; if no row is found, the combo is left as it is. Three pseudo rows are added:
    ''' -1 with the AREA caption at the top, then -2 as a separator and -3 as the select prompt at
    ''' the end.
    ''' </summary>
    Private Sub FillArea(ByVal area_NId As String)
        Dim strAreaLevel As String = String.Empty
        Dim strSQL As String = String.Empty
        Dim drBase As IDataReader
        With Me
            strSQL = _DbQuery.Area.GetArea(0, area_NId)
            drBase = _DbConnection.ExecuteReader(strSQL)
            ' If the query returns several rows, the last row's level is the one used.
            While drBase.Read()
                strAreaLevel = drBase("Area_Level").ToString()
            End While
            drBase.Close()
            If strAreaLevel.Length > 0 Then
                .cmbArea.DisplayMember = "Area_Name"
                .cmbArea.ValueMember = "Area_NId"
                strSQL = _DbQuery.Area.GetAreaByAreaLevel(strAreaLevel)
                Dim dt As DataTable = _DbConnection.ExecuteDataTable(strSQL)

                Dim AreaWild As DataRow = dt.NewRow()
                ' Area_NId is made the primary key so RefreshPresentation can look rows up with
                ' Rows.Find.
                Dim PK(0) As DataColumn
                PK(0) = dt.Columns("Area_NId")
                dt.PrimaryKey = PK

                ' Negative NIds mark pseudo rows. UpdateUserSelection applies only an AreaNId
                ' above 0, so picking one of these leaves the stored area unchanged.
                AreaWild("Area_NId") = -1
                AreaWild("Area_Name") = LanguageString.AREA
                AreaWild("Area_Global") = 0
                dt.Rows.InsertAt(AreaWild, 0)

                AreaWild = dt.NewRow
                AreaWild("Area_NId") = -2
                AreaWild("Area_Name") = "--------------------------------------------------------"
                AreaWild("Area_Global") = 0
                dt.Rows.Add(AreaWild)

                AreaWild = dt.NewRow
                AreaWild("Area_NId") = -3
                AreaWild("Area_Name") = LanguageString.SELECT_AREA
                AreaWild("Area_Global") = 0
                dt.Rows.Add(AreaWild)

                .cmbArea.DisplayMember = "Area_Name"
                .cmbArea.ValueMember = "Area_NId"
                .cmbArea.DataSource = dt
                ' CInt raises on text that is not a number, so callers pass a single NId. Both
                ' callers have event suppression off here, so setting SelectedValue also lets
                ' cmbArea_SelectedIndexChanged copy the value into AreaNId.
                .cmbArea.SelectedValue = CInt(area_NId)

                .cmbArea.Enabled = True
                .btnAreaAdvanced.Enabled = True

            End If
        End With
    End Sub

    ''' <summary>
    ''' Binds both year combos to the same period list, with a placeholder row of NId -1 at index 0.
    ''' cmbYearTo gets a copy so its placeholder can show the LASTEYEAR caption without changing
    ''' cmbYearFrom's. GetSelectedTimePeriodNIds reads rows of cmbYearFrom's table for both indexes,
    ''' which works because the copy has the same row order.
    ''' </summary>
    Private Sub FillTimePeriod()

        Dim strSQL As String = String.Empty
        strSQL = _DbQuery.Timeperiod.GetTimePeriod(-1, "", "TimePeriod")

        Dim dtTime As DataTable = _DbConnection.ExecuteDataTable(strSQL)
        Dim drTimePeriod As DataRow = dtTime.NewRow
        drTimePeriod.Item("TimePeriod_NId") = -1
        drTimePeriod.Item("TimePeriod") = LanguageString.FIRSTYEAR
        dtTime.Rows.InsertAt(drTimePeriod, 0)

        Me.cmbYearFrom.DisplayMember = "TimePeriod"
        Me.cmbYearFrom.ValueMember = "TimePeriod_NId"
        Me.cmbYearFrom.DataSource = dtTime

        Me.cmbYearTo.DisplayMember = "TimePeriod"
        Me.cmbYearTo.ValueMember = "TimePeriod_NId"
        Me.cmbYearTo.DataSource = dtTime.Copy
        CType(Me.cmbYearTo.DataSource, DataTable).Rows(0)("TimePeriod") = LanguageString.LASTEYEAR

    End Sub

    ''' <summary>
    ''' Fills the IUS drop-down with one row per indicator, unit and subgroup, sorted by those
    ''' three. Later code reads a row's cells by position, 0 as the id and 1 to 3 as indicator, unit
    ''' and subgroup. It therefore relies on the query returning these four columns in that order.
    ''' </summary>
    Private Sub GetIUS()
        Dim colPosition As Integer = 0
        Dim colCount As Integer = 0
        Dim dt As DataTable = _DbConnection.ExecuteDataTable(_DbQuery.IUS.GetIUS(-1, "", FieldSelection.ID))
        colCount = dt.Columns.Count
        While (colPosition < colCount)

            ' Any column other than these four is removed in place. After a removal, both the
            ' position and the count step back before the loop tests again.
            If (dt.Columns.Item(colPosition).ColumnName.ToUpper = "IUSNId".ToUpper) OrElse _
                (dt.Columns.Item(colPosition).ColumnName.ToUpper = "Indicator_Name".ToUpper) OrElse _
                (dt.Columns.Item(colPosition).ColumnName.ToUpper = "Unit_Name".ToUpper) OrElse _
                (dt.Columns.Item(colPosition).ColumnName.ToUpper = "Subgroup_Val".ToUpper) Then

                colPosition = colPosition + 1
            Else

                dt.Columns.RemoveAt(colPosition)
                colPosition = colPosition - 1
                colCount = colCount - 1
            End If
        End While

        Dim dv As DataView = dt.DefaultView
        dv.Sort = "Indicator_Name,Unit_Name,Subgroup_Val"

        ' ToTable copies the sorted view, so the table that gets bound is itself in sorted order.
        dt = dv.ToTable()

        dt.Columns("Indicator_Name").Caption = LanguageString.INDICATOR
        dt.Columns("Unit_Name").Caption = LanguageString.UNIT
        dt.Columns("Subgroup_Val").Caption = LanguageString.SUBGROUP

        ' Set to one more than the row count so the whole list drops down.
        Me.cmbIUS.MaxDropDownItems = dt.Rows.Count + 1

        Me.cmbIUS.ValueMember = "IUSNId"
        Me.cmbIUS.DisplayMember = "Indicator_Name"
        Me.cmbIUS.DataSource = dt

        ' The id column stays the value member but is hidden, and the indicator text gets the
        ' width.
        Me.cmbIUS.Rows.Band.Columns("IUSNId").Hidden = True
        Me.cmbIUS.Rows.Band.Columns("Indicator_Name").Width = 300

    End Sub
#End Region

    ''' <summary>
    ''' Presets the combos from a stored selection. The area combo is cleared and disabled, then
    ''' refilled and enabled by FillArea only when the selection names exactly one area. For
    ''' example, 12 fills the list around area 12, while 12,15 leaves the combo disabled and clears
    ''' AreaNId. The IUS combo follows the same rule, but only when the presentation shows IUS. The
    ''' year combos go back to their placeholder, and the MRD box copies the stored flag.
    ''' </summary>
    Private Sub SetPresentationSelections(ByVal UserSelection As GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection)
        With Me
            Dim AreaNIds As String = String.Empty
            Dim IndicatorNIds As String = String.Empty

            .cmbArea.Text = "<Select Area>"
            .cmbArea.Enabled = False
            .btnAreaAdvanced.Enabled = False
            .cmbArea.DataSource = Nothing

            If UserSelection.AreaNIds.Length > 0 Then
                If UserSelection.AreaNIds.Split(",".ToCharArray).Length = 1 Then
                    AreaNIds = UserSelection.AreaNIds.Split(",".ToCharArray)(0)
                    FillArea(AreaNIds)

                Else
                    AreaNId = String.Empty
                End If
            End If

            ' SingleIUS records that one indicator can be swapped; UpdateUserSelection replaces
            ' the indicator only when it is True.
            If UserSelection.ShowIUS AndAlso UserSelection.IndicatorNIds.Length > 0 Then
                If UserSelection.IndicatorNIds.Split(",".ToCharArray).Length = 1 Then
                    IndicatorNIds = UserSelection.IndicatorNIds.Split(",".ToCharArray)(0)
                    .cmbIUS.Enabled = True
                    .btnIndicatorAdvanced.Enabled = True
                    Me.SingleIUS = True
                    .cmbIUS.Value = Convert.ToInt32(IndicatorNIds)
                Else
                    .cmbIUS.Enabled = False
                    .btnIndicatorAdvanced.Enabled = False
                    Me.SingleIUS = False
                End If
            Else
                .cmbIUS.Enabled = False
                .btnIndicatorAdvanced.Enabled = False
            End If

            ' During Load the year combos are not bound yet when this runs, so these guards skip
            ' the reset there.
            If .cmbYearFrom.Items.Count > 0 Then
                .cmbYearFrom.SelectedIndex = 0
            End If

            If .cmbYearTo.Items.Count > 0 Then
                .cmbYearTo.SelectedIndex = 0
            End If

            ' Default value to mark MRD if present in selected presentation
            .chkMRD.Checked = UserSelection.DataViewFilters.MostRecentData

        End With
    End Sub
#End Region

#Region " Public Function ..."
    ''' <summary>
    ''' Reads a gallery presentation's stored selection into the combos. The file's type picks the
    ''' loader, and each loader calls UpdateNIdsFromGIds with this form's connection before
    ''' SetPresentationSelections runs. Dynamic reports and files with no serialized text leave the
    ''' combos as they are. The loaded object stays in TP, GP or CurrentMap.
    ''' </summary>
    Public Sub AddPresentation(ByVal presentationPath As String)

        Dim presentationType As Presentation.PresentationType = _
                        DI_LibBAL.UI.Presentations.Presentation.GetPresentationType(presentationPath)

        If Not presentationType = Presentation.PresentationType.Dynamic_Report Then
            Dim serializedText As String = String.Empty


            Select Case presentationType

                Case Presentation.PresentationType.Table

                    serializedText = Presentation.GetSerializedPresentationText(presentationPath, _
                            presentationType, _DbUserPreference.General.ShowExcel)

                    If serializedText.Length > 0 Then

                        TP = Table.TablePresentation.LoadFromSerializeText(serializedText)
                        TP.UserPreference.UserSelection.UpdateNIdsFromGIds(_DbConnection, _DbQuery)
                        SetPresentationSelections(TP.UserPreference.UserSelection)


                    End If
                Case Presentation.PresentationType.Graph

                    serializedText = Presentation.GetSerializedPresentationText(presentationPath, _
                            presentationType, _DbUserPreference.General.ShowExcel)

                    If serializedText.Length > 0 Then

                        GP = Graph.GraphPresentation.LoadFromSerializeText(serializedText)
                        GP.TablePresentation.UserPreference.UserSelection.UpdateNIdsFromGIds(_DbConnection, _DbQuery)

                        SetPresentationSelections(GP.TablePresentation.UserPreference.UserSelection)

                    End If
                Case Presentation.PresentationType.Map

                    serializedText = Presentation.GetSerializedPresentationText(presentationPath, _
                            presentationType, _DbUserPreference.General.ShowExcel)

                    If serializedText.Length > 0 Then

                        CurrentMap = Map.Map.LoadFromSerializeText(serializedText, _DbConnection, _DbQuery)

                        SetPresentationSelections(CurrentMap.UserPreference.UserSelection)

                    End If
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Checks the file, or every presentation a report links, first on area and then on IUS,
    ''' enabling each combo only when they all agree. The area name left in an enabled combo becomes
    ''' the text later replaced in output names. A disabled combo leaves it empty, so naming goes by
    ''' indicator.
    ''' </summary>
    Public Sub ValidateDynamicReport(ByVal reportPath As String)
        ' Declare the array to store FieldType values
        Dim arrFieldTypes As Array = [Enum].GetValues(GetType(FieldType))

        For i As Integer = 0 To arrFieldTypes.Length - 1
            ValidateDynamicReport(reportPath, CType(arrFieldTypes.GetValue(i), FieldType))
        Next
        If cmbArea.Enabled Then
            RefreshedPresentationAreaName = cmbArea.Text
        Else
            RefreshedPresentationAreaName = String.Empty

        End If
    End Sub

    ''' <summary>
    ''' For one field, collects the NId stored in each linked .xls shape of the report, or in the
    ''' gallery file itself. The matching combo is enabled and set to that NId only when
    ''' ValidateField finds all values equal and single. A missing report file, a missing linked
    ''' file or a report with no linked presentation disables the combo.
    ''' </summary>
    Private Sub ValidateDynamicReport(ByVal reportPath As String, ByVal field As FieldType)
        Dim field_NId As List(Of Integer)
        Dim ShowExcelWorkbook As Integer
        Dim validated As Boolean
        Dim workbookName As String
        Dim shape As IShape

        If System.IO.File.Exists(reportPath) Then
            validated = True
            ShowExcelWorkbook = 0
            field_NId = New List(Of Integer)

            ' Shape names hold the full path of the linked presentation, as InsertImage sets them,
            ' so a name ending in .xls marks a linked presentation.
            If RefreshFileType = [Global].ReplicateType.Report Then
                moAdvanceReportSpreadSheet.GetLock()
                For Each shape In moAdvanceReportSpreadSheet.ActiveWorksheet.Shapes
                    workbookName = shape.Name

                    If Not String.IsNullOrEmpty(workbookName) AndAlso workbookName.ToLower.EndsWith(".xls") Then
                        If File.Exists(workbookName) Then
                            ' field_NId is passed by reference and grows with each file, and
                            ' ValidateField compares the whole list. The result of the last call
                            ' therefore covers every file seen so far.
                            validated = ValidateField(workbookName, field_NId, field)
                            ' Counts linked presentations; zero means there is nothing to agree
                            ' on, and the field is disabled below.
                            ShowExcelWorkbook += 1
                        Else
                            validated = False
                            cmbArea.Enabled = False
                            Exit For
                        End If
                    End If
                Next
                moAdvanceReportSpreadSheet.ReleaseLock()
            ElseIf RefreshFileType = [Global].ReplicateType.Gallery Then
                validated = ValidateField(reportPath, field_NId, field)
                ShowExcelWorkbook += 1
            End If

            ' Reading field_NId(0) is safe here, because ValidateField returns True only when the
            ' list has at least one entry.
            If validated AndAlso ShowExcelWorkbook > 0 Then

                If field = FieldType.Area Then
                    btnAreaAdvanced.Enabled = True
                    Me.cmbArea.Enabled = True
                    ' The data source is cleared with the change event suppressed, then FillArea
                    ' rebinds with the event active, so AreaNId ends up as the agreed area.
                    SupressComboSelectedIndexChangeEvent = True
                    Me.cmbArea.DataSource = Nothing
                    SupressComboSelectedIndexChangeEvent = False
                    FillArea(field_NId(0).ToString)
                    Me.cmbArea.SelectedValue = field_NId(0)
                Else
                    ' Setting SingleIUS lets UpdateUserSelection swap the indicator later.
                    Me.cmbIUS.Enabled = True
                    Me.btnIndicatorAdvanced.Enabled = True
                    Me.SingleIUS = True
                    Me.cmbIUS.Value = field_NId(0)
                End If
            ElseIf Not validated OrElse ShowExcelWorkbook <= 0 Then
                If field = FieldType.Area Then
                    Me.cmbArea.SelectedIndex = -1
                    Me.cmbArea.Enabled = False
                    Me.btnAreaAdvanced.Enabled = False
                Else
                    Me.cmbIUS.Enabled = False
                    Me.btnIndicatorAdvanced.Enabled = False
                    Me.SingleIUS = False
                End If

            End If
        Else
            ' A file that no longer exists disables the field outright.
            If field = FieldType.Area Then
                btnAreaAdvanced.Enabled = False
                Me.cmbArea.Enabled = False
            Else
                Me.cmbIUS.Enabled = False
                Me.btnIndicatorAdvanced.Enabled = False
                Me.SingleIUS = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Loads one presentation by type and appends to field_NId the single NId it stores for the
    ''' field, or -1 when it stores a list or an unreadable value. It also appends the
    ''' presentation's MRD flag to ReportMRD. Then it checks the whole list: 5 gives True, 5,5,5
    ''' True, 5,7 False, -1 or -1,-1 False, and an empty list False. The type is judged from the
    ''' file name alone.
    ''' </summary>
    Private Function ValidateField(ByVal presentationFilePath As String, ByRef field_NId As List(Of Integer), ByVal field As FieldType) As Boolean

        Dim index As Integer
        Dim validated As Boolean = False
        Dim serializedText As String = String.Empty
        Dim presentationFileName As String = Path.GetFileName(presentationFilePath)
        Dim presentationDirectoryPath As String = Path.GetDirectoryName(presentationFilePath)
        Dim presentationType As Presentation.PresentationType = Presentation.GetPresentationType(presentationFileName)
        Dim TP As Table.TablePresentation
        Dim GP As Graph.GraphPresentation
        Dim mapObject As Map.Map

        Select Case presentationType
            Case Presentation.PresentationType.Table
                serializedText = Presentation.GetSerializedPresentationText(System.IO.Path.Combine(presentationDirectoryPath, presentationFileName), _
                        presentationType, _DbUserPreference.General.ShowExcel)
                If Not String.IsNullOrEmpty(serializedText) Then
                    TP = Table.TablePresentation.LoadFromSerializeText(serializedText)
                    If Not IsNothing(_DbConnection) AndAlso Not IsNothing(_DbQuery) Then
                        TP.UserPreference.UserSelection.UpdateNIdsFromGIds( _
                                _DbConnection, _
                                 _DbQuery)

                        If field = FieldType.Area Then
                            ' GetArea_NId only turns a comma list into one integer, so the same
                            ' parser serves indicator ids too.
                            field_NId.Add(GetArea_NId(TP.UserPreference.UserSelection.AreaNIds))
                        Else
                            ' An IUS entry is added only when the presentation shows IUS; if none
                            ' is added, the IUS check below fails.
                            If TP.UserPreference.UserSelection.ShowIUS Then
                                field_NId.Add(GetArea_NId(TP.UserPreference.UserSelection.IndicatorNIds))
                            End If
                        End If
                        ' Each call adds one flag, so a presentation contributes one flag on the
                        ' Area pass and one on the IUS pass.
                        If (TP.UserPreference.UserSelection.DataViewFilters.MostRecentData) Then
                            ReportMRD.Add(True)
                        Else
                            ReportMRD.Add(False)
                        End If
                    End If
                End If
            Case Presentation.PresentationType.Graph
                serializedText = Presentation.GetSerializedPresentationText(System.IO.Path.Combine(presentationDirectoryPath, presentationFileName), _
                    presentationType, _DbUserPreference.General.ShowExcel)
                If Not String.IsNullOrEmpty(serializedText) Then
                    GP = Graph.GraphPresentation.LoadFromSerializeText(serializedText)
                    If Not IsNothing(_DbConnection) AndAlso Not IsNothing(_DbQuery) Then


                        GP.TablePresentation.UserPreference.UserSelection.UpdateNIdsFromGIds( _
                                _DbConnection, _
                                _DbQuery)

                        If field = FieldType.Area Then
                            field_NId.Add(GetArea_NId(GP.TablePresentation.UserPreference.UserSelection.AreaNIds))
                        Else
                            If GP.TablePresentation.UserPreference.UserSelection.ShowIUS Then
                                field_NId.Add(GetArea_NId(GP.TablePresentation.UserPreference.UserSelection.IndicatorNIds))
                            End If
                        End If

                    End If
                    If (GP.TablePresentation.UserPreference.UserSelection.DataViewFilters.MostRecentData) Then
                        ReportMRD.Add(True)
                    Else
                        ReportMRD.Add(False)
                    End If
                End If
            Case Presentation.PresentationType.Map
                serializedText = Presentation.GetSerializedPresentationText(System.IO.Path.Combine(presentationDirectoryPath, presentationFileName), _
                    presentationType, _DbUserPreference.General.ShowExcel)
                If Not String.IsNullOrEmpty(serializedText) Then
                    If Not IsNothing(_DbConnection) AndAlso Not IsNothing(_DbQuery) Then
                        mapObject = Map.Map.LoadFromSerializeText(serializedText, _DbConnection, _DbQuery)
                        If Not IsNothing(mapObject) Then
                            If field = FieldType.Area Then
                                field_NId.Add(GetArea_NId(mapObject.UserPreference.UserSelection.AreaNIds))
                            ElseIf mapObject.UserPreference.UserSelection.ShowIUS Then
                                field_NId.Add(GetArea_NId(mapObject.UserPreference.UserSelection.IndicatorNIds))
                            End If
                            If mapObject.UserPreference.UserSelection.DataViewFilters.MostRecentData Then
                                ReportMRD.Add(True)
                            Else
                                ReportMRD.Add(False)
                            End If
                        End If
                    End If

                End If
            Case Presentation.PresentationType.Dynamic_Report
        End Select

        ' Check the vadility of FieldType (Area/IUS)
        For index = 0 To field_NId.Count - 2
            If field_NId.Item(index) = field_NId.Item(index + 1) AndAlso field_NId.Item(index) <> -1 Then
                validated = True
            Else
                validated = False
                Exit For
            End If
        Next

        ' A single valid entry has no neighbour to compare with, so it is accepted here.
        If field_NId.Count = 1 AndAlso field_NId.Item(0) <> -1 Then
            validated = True
        End If

        ' For IUS, an empty list, which comes from presentations that do not show IUS, is a
        ' failure.
        If field = FieldType.IUS AndAlso field_NId.Count = 0 Then
            validated = False
        End If

        Return validated
    End Function

    ''' <summary>
    ''' Returns the NId when the text holds exactly one integer, otherwise -1. For example, 12 gives
    ''' 12 and 12,15 gives -1. Empty, non-numeric or Nothing input also gives -1, through the caught
    ''' exception.
    ''' </summary>
    Private Function GetArea_NId(ByVal area_NId As String) As Integer

        Dim area_NId_Integer As Integer = -1
        Try
            If area_NId.Contains(",") Then
                area_NId_Integer = -1
            Else
                area_NId_Integer = Convert.ToInt32(area_NId)
            End If
        Catch ex As Exception
            area_NId_Integer = -1
        End Try
        Return area_NId_Integer
    End Function
    ''' <summary>
    ''' Refreshes a report in one of three modes. First, each shape linking an existing .xls file is
    ''' recorded in ImageInfo and basePresentation. With areas or indicators chosen in the advanced
    ''' dialogs, the original report is copied once per entry under a derived name, opened in the
    ''' view, refreshed and saved; otherwise the open report is refreshed and saved over itself.
    ''' Afterwards the thumbnails of the originally linked presentations are redrawn. Returns the
    ''' last refreshed presentation path, or empty on error.
    ''' </summary>
    Private Function RefreshReportThumbnail(ByVal reportPath As String) As String
        Dim strPresentationFileName As String
        Dim refreshedPresentationPath As String = String.Empty
        strPresentationFileName = _FilePath
        Dim IndexNo As Integer

        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            Dim sgShape As IShape
            Dim imgPath As String

            IndexNo = 0

            moAdvanceReportSpreadSheet.GetLock()
            ' The arrays are sized by all shapes, but rows are filled only for linked
            ' presentations; GenerateReport skips rows left empty.
            ReDim ImageInfo(moAdvanceReportSpreadSheet.ActiveWorksheet.Shapes.Count - 1, 4)
            Dim basePresentation(moAdvanceReportSpreadSheet.ActiveWorksheet.Shapes.Count - 1) As String
            For Each sgShape In moAdvanceReportSpreadSheet.ActiveWorksheet.Shapes
                imgPath = sgShape.Name
                If Not String.IsNullOrEmpty(imgPath) AndAlso imgPath.EndsWith("xls") AndAlso File.Exists(imgPath) Then
                    ImageInfo(IndexNo, 0) = imgPath
                    ImageInfo(IndexNo, 1) = Convert.ToString(sgShape.Top)
                    ImageInfo(IndexNo, 2) = Convert.ToString(sgShape.Left)

                    ImageInfo(IndexNo, 3) = CStr(sgShape.Width)
                    ImageInfo(IndexNo, 4) = CStr(sgShape.Height)
                    basePresentation(IndexNo) = ImageInfo(IndexNo, 0)
                    IndexNo += 1


                End If
            Next
            moAdvanceReportSpreadSheet.ReleaseLock()

            ' Area batch: areaName keeps the area shown before the loop, which is the name each
            ' linked presentation's file is renamed from.
            If Not IsNothing(SelectedArea) AndAlso SelectedArea.Count >= 1 Then

                TotalRefreshCount = SelectedArea.Count

                Dim areaName As String = cmbArea.Text
                Dim CopiedReportFullPath As String = _FilePath

                For Each item As KeyValuePair(Of Integer, String) In SelectedArea
                    ' A failure for one area is swallowed and the loop moves on to the next,
                    ' leaving any copy already made.
                    Try
                        RefreshCount += 1
                        ProgressControl.Row1.Text = Me.Generating & "   " & RefreshCount.ToString & " \ " & TotalRefreshCount.ToString
                        ProgressControl.Row2.Text = item.Value
                        ProgressControl.Row4.Text = String.Empty
                        ProgressControl.Refresh()

                        ' From the second pass on, this variable still holds the previous copy's
                        ' full path. GetFileName strips the folder, so the new name is derived
                        ' from the last copy's name.
                        strPresentationFileName = System.IO.Path.GetFileName(strPresentationFileName)

                        RefreshedPresentationIndicatorName = String.Empty
                        Me.AreaNId = item.Key.ToString
                        ' Error in renaming of report/gallery items
                        If strPresentationFileName.ToLower.Contains(RefreshedPresentationAreaName.ToLower) Then
                            ' The old area name, matched in lower case, is replaced by the new
                            ' one; if the old name is absent, the new name is put in front. For
                            ' example, with old area North and new area East, North Survey.xls
                            ' gives East survey.xls, and Survey.xls gives East - Survey.xls.
                            strPresentationFileName = DICommon.GetValidFileName(strPresentationFileName.ToLower.Replace(RefreshedPresentationAreaName.ToLower, item.Value))
                        Else
                            strPresentationFileName = DICommon.GetValidFileName(item.Value & " - " & strPresentationFileName.Trim)
                        End If
                        Dim RefreshFolderPath As String = System.IO.Path.GetDirectoryName(_FilePath)
                        ' Names are cut to 213 characters. Copy Of is then prefixed until no file
                        ' of that name exists in the report's folder, cutting again each time; if
                        ' East survey.xls exists, the copy becomes Copy Of East survey.xls.
                        If strPresentationFileName.Length > 213 Then strPresentationFileName = strPresentationFileName.Substring(0, 213)

                        While (IO.File.Exists(Path.Combine(RefreshFolderPath, Path.GetFileName(strPresentationFileName))))
                            strPresentationFileName = "Copy Of " & strPresentationFileName
                            If strPresentationFileName.Length > 213 Then strPresentationFileName = strPresentationFileName.Substring(0, 213)
                        End While

                        ProgressControl.Row3.Text = Path.GetFileName(strPresentationFileName)
                        ProgressControl.Refresh()
                        strPresentationFileName = Path.Combine(RefreshFolderPath, Path.GetFileName(strPresentationFileName))


                        ' Each copy starts from the original report at FilePath, not from the
                        ' previous copy.
                        System.IO.File.Copy(CopiedReportFullPath, strPresentationFileName)


                        ' The view's workbook is closed and the copy opened in its place, so the
                        ' picture swaps and the SaveAs below change the copy and not the original
                        ' report.
                        moAdvanceReportSpreadSheet.GetLock()
                        moAdvanceReportSpreadSheet.ActiveWorkbook.Close()
                        moAdvanceReportSpreadSheet.ReleaseLock()
                        Dim workbook As IWorkbook = Factory.GetWorkbook(strPresentationFileName)
                        moAdvanceReportSpreadSheet.ActiveWorkbook = workbook

                        ' Selecting the area also makes it the prefix GenerateReport passes on.
                        ' RefreshedPresentationAreaName goes back to the pre-loop name, so each
                        ' linked file is renamed from the original area.
                        Me.cmbArea.SelectedValue = Convert.ToInt32(item.Key)
                        RefreshedPresentationAreaName = areaName
                        refreshedPresentationPath = GenerateReport(ImageInfo, basePresentation)

                        ' Percentage done; for example, 2 of 4 gives 50.
                        ProgressControl.SetProgressBarValue((RefreshCount / TotalRefreshCount) * 100)
                        ProgressControl.Refresh()

                        ' Closes every workbook still open in Excel between entries, under the
                        ' en-US culture that the Finally block restores; failures are ignored.
                        Try
                            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")

                            If goUserPreference.General.ShowExcel AndAlso goExcel.ExcelApp.Workbooks.Count > 0 Then
                                goExcel.ExcelApp.Workbooks.Close()
                            End If


                        Catch ex As Exception

                        Finally
                            Thread.CurrentThread.CurrentCulture = culture
                        End Try

                        moAdvanceReportSpreadSheet.GetLock()
                        ' Excel8 saves the copy, with its new pictures, in .xls format. Setting
                        ' the area name to the one just used lets the next pass replace it in the
                        ' name taken from this copy.
                        moAdvanceReportSpreadSheet.ActiveWorkbook.SaveAs(strPresentationFileName, FileFormat.Excel8)
                        moAdvanceReportSpreadSheet.ReleaseLock()
                        RefreshedPresentationAreaName = Me.cmbArea.Text

                    Catch ex As Exception

                    End Try
                Next

            ElseIf Not IsNothing(SelectedIndicator) AndAlso SelectedIndicator.Count >= 1 Then

                ' Indicator batch: area naming is switched off so SavePresentationIntoGallery
                ' names linked files by indicator. UpdateIndicatorCombo first adds to the combo
                ' any chosen indicator it lacks.
                TotalRefreshCount = SelectedIndicator.Count

                RefreshedPresentationAreaName = String.Empty
                UpdateIndicatorCombo(SelectedIndicator)

                Dim IndicatorName As String = Me.cmbIUS.Value & "_{#}_" & _
                                                Me.cmbIUS.SelectedRow.Cells.Item(1).Text & "_{#}_" & _
                                                Me.cmbIUS.SelectedRow.Cells.Item(2).Text & "_{#}_" & _
                                                Me.cmbIUS.SelectedRow.Cells.Item(3).Text
                Dim presentationFullPath As String = _FilePath
                For Each item As KeyValuePair(Of Integer, String) In SelectedIndicator

                    Try
                        ' The entry's value splits into indicator, unit and subgroup, and the copy
                        ' is named from indicator and subgroup. For example, Literacy
                        ' rate_{#}_Percent_{#}_Total gives Literacy rate Total.xls, which is then
                        ' cut and prefixed with Copy Of in the same way as the area names.
                        Dim str As String() = DICommon.SplitString(item.Value, "_{#}_")
                        RefreshCount += 1
                        ProgressControl.Row1.Text = Me.Generating & "   " & RefreshCount.ToString & " \ " & TotalRefreshCount.ToString
                        ProgressControl.Row2.Text = str(0) & " - " & str(1) & " - " & str(2)
                        ProgressControl.Row4.Text = String.Empty
                        ProgressControl.Refresh()
                        strPresentationFileName = System.IO.Path.GetFileName(strPresentationFileName)


                        RefreshedPresentationAreaName = String.Empty
                        Me.IndicatorNId = item.Key.ToString

                        ' Error in renaming of report/gallery items
                        strPresentationFileName = DICommon.GetValidFileName(str(0) & " " & str(2) & ".xls")
                        Dim RefreshFolderPath As String = System.IO.Path.GetDirectoryName(_FilePath)
                        If strPresentationFileName.Length > 213 Then strPresentationFileName = strPresentationFileName.Substring(0, 213)

                        While (IO.File.Exists(Path.Combine(RefreshFolderPath, Path.GetFileName(strPresentationFileName))))
                            strPresentationFileName = "Copy Of " & strPresentationFileName
                            If strPresentationFileName.Length > 213 Then strPresentationFileName = strPresentationFileName.Substring(0, 213)
                        End While

                        ProgressControl.Row3.Text = Path.GetFileName(strPresentationFileName)

                        ProgressControl.Refresh()
                        strPresentationFileName = Path.Combine(RefreshFolderPath, Path.GetFileName(strPresentationFileName))

                        System.IO.File.Copy(presentationFullPath, strPresentationFileName)


                        moAdvanceReportSpreadSheet.GetLock()
                        moAdvanceReportSpreadSheet.ActiveWorkbook.Close()
                        moAdvanceReportSpreadSheet.ReleaseLock()
                        Dim workbook As IWorkbook = Factory.GetWorkbook(strPresentationFileName)
                        moAdvanceReportSpreadSheet.ActiveWorkbook = workbook

                        ' Setting the text and then the value selects the indicator for this pass.
                        ' SavePresentationIntoGallery splits the full
                        ' Indicator_{#}_Unit_{#}_Subgroup value to name each linked file.
                        Me.cmbIUS.Text = str(0)
                        Me.cmbIUS.Value = Convert.ToInt32(item.Key)
                        RefreshedPresentationIndicatorName = item.Value


                        refreshedPresentationPath = GenerateIUSReport(ImageInfo, basePresentation)

                        ProgressControl.SetProgressBarValue((RefreshCount / TotalRefreshCount) * 100)
                        ProgressControl.Refresh()

                        Try
                            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")

                            If goUserPreference.General.ShowExcel AndAlso goExcel.ExcelApp.Workbooks.Count > 0 Then
                                goExcel.ExcelApp.Workbooks.Close()
                            End If


                        Catch ex As Exception

                        Finally
                            Thread.CurrentThread.CurrentCulture = culture
                        End Try

                        moAdvanceReportSpreadSheet.GetLock()
                        moAdvanceReportSpreadSheet.ActiveWorkbook.SaveAs(strPresentationFileName, FileFormat.Excel8)
                        moAdvanceReportSpreadSheet.ReleaseLock()
                        RefreshedPresentationIndicatorName = Me.cmbIUS.Text

                    Catch ex As Exception

                    End Try


                Next

            Else

                ' Single refresh: a set AreaNId selects the area path, and clearing it afterwards
                ' keeps a later save from reusing it.
                If Not String.IsNullOrEmpty(AreaNId) Then
                    ProgressControl.Row1.Text = Me.Generating & "   1 \ 1"
                    ProgressControl.Row2.Text = Me.cmbArea.Text
                    ProgressControl.Row3.Text = System.IO.Path.GetFileName(_FilePath)
                    ProgressControl.Refresh()

                    refreshedPresentationPath = GenerateReport(ImageInfo, basePresentation)
                    AreaNId = String.Empty

                Else

                    ProgressControl.Row1.Text = Me.Generating & "   1 \ 1"

                    ' A disabled IUS combo has no selected row to read, so the label falls back to
                    ' the area, or Row2 is left untouched.
                    If Me.cmbIUS.Enabled Then
                        ProgressControl.Row2.Text = Me.cmbIUS.SelectedRow.Cells.Item(1).Text & " - " & Me.cmbIUS.SelectedRow.Cells.Item(2).Text & " - " & Me.cmbIUS.SelectedRow.Cells.Item(3).Text
                    ElseIf cmbArea.Enabled Then
                        ProgressControl.Row2.Text = cmbArea.Text
                    End If

                    ProgressControl.Row3.Text = System.IO.Path.GetFileName(_FilePath)
                    ProgressControl.Refresh()

                    ' Rebuilt in "Indicator_{#}_Unit_{#}_Subgroup" form from the combo's
                    ' visible cells 1 to 3. With the combo disabled the indicator is kept, and so
                    ' is the name.
                    If Me.cmbIUS.Enabled Then
                        Me.RefreshedPresentationIndicatorName = Me.cmbIUS.SelectedRow.Cells.Item(1).Text & "_{#}_" & _
                                                           Me.cmbIUS.SelectedRow.Cells.Item(2).Text & "_{#}_" & _
                                                        Me.cmbIUS.SelectedRow.Cells.Item(3).Text
                    End If

                    refreshedPresentationPath = GenerateIUSReport(ImageInfo, basePresentation)

                End If
                ' The single refresh swaps the pictures in the open report, which is saved over it.
                moAdvanceReportSpreadSheet.GetLock()
                moAdvanceReportSpreadSheet.ActiveWorkbook.SaveAs(_FilePath, FileFormat.Excel8)
                moAdvanceReportSpreadSheet.ReleaseLock()


            End If

            ' Whichever mode ran, the thumbnail of each originally linked presentation file is
            ' deleted and drawn again.
            If File.Exists(_FilePath) Then
                For Each item As String In basePresentation
                    Dim thumbnailPath As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(item), _
                                                System.IO.Path.GetFileNameWithoutExtension(item) & THUMBNAIL_EXTENSION)

                    System.IO.File.Delete(thumbnailPath)
                    GetPresentationThumbnail(item, Presentation.GetPresentationType(item))
                Next
            End If

        Catch ex As Exception
            ' Any error outside the per-entry handlers ends the refresh with an empty result.
            refreshedPresentationPath = String.Empty
        End Try

        Return refreshedPresentationPath
    End Function

    ''' <summary>
    ''' Regenerates ImageInfo row presentaionIndex and returns the saved path, or empty on failure.
    ''' It loads the file against this database, writes the form's choices into its selection with
    ''' UpdateUserSelection, initialises it, generates a new workbook in outputFolder under a
    ''' time-stamped name and adds the selection sheet. SavePresentationIntoGallery then copies that
    ''' workbook beside the source under a derived name, and for reports the matching picture is
    ''' replaced. The loaded object is disposed and cleared at the end.
    ''' </summary>
    Private Function RefreshPresentation(ByVal presentaionIndex As Integer, ByVal outputFolder As String, ByVal changedIUSorArea As String) As String

        Dim RefreshedGalleryPresentationPath As String = String.Empty

        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Dim presentationType As Presentation.PresentationType
        Dim RefreshedPresentationPath As String = String.Empty
        Dim Presentation_InitializeComplete As Boolean = False
        Dim ReplacePresentation As Boolean = True

        presentationType = Presentation.GetPresentationType(ImageInfo(presentaionIndex, 0))
        Dim serializedText As String = Presentation.GetSerializedPresentationText(ImageInfo(presentaionIndex, 0), _
                presentationType, _DbUserPreference.General.ShowExcel)
        Dim ExceptionDescription As String = String.Empty

        ' Empty serialized text leaves the presentation uninitialised, which is reported as a
        ' failure below.
        If serializedText.Length > 0 Then
            Select Case presentationType

                Case Presentation.PresentationType.Table

                    TP = Table.TablePresentation.LoadFromSerializeText(serializedText, _DbConnection, _DbQuery)

                    ' created to hold the old Area NId.
                    If Me.AreaNId.Length > 0 AndAlso Convert.ToInt32(Me.AreaNId) > 0 Then
                        Dim intAreaAlternateKeyFromDataview As Integer = -1
                        Dim AreaName As String = String.Empty
                        'Fill Area Name 
                        If Not IsNothing(cmbArea.DataSource) Then
                            ' Get Area Name from drop down by Special Area NId 
                            intAreaAlternateKeyFromDataview = CType(Me.cmbArea.DataSource, DataTable).Rows.IndexOf(CType(Me.cmbArea.DataSource, DataTable).Rows.Find(TP.UserPreference.UserSelection.AreaNIds))
                            If intAreaAlternateKeyFromDataview > -1 Then
                                AreaName = CType(Me.cmbArea.DataSource, DataTable).Rows(intAreaAlternateKeyFromDataview).Item("Area_Name").ToString()
                            End If
                        End If
                    End If

                    ' The stored selection gets the new area, periods, indicator and MRD setting
                    ' before initialisation, so the generated data follows the form's choices.
                    UpdateUserSelection(TP.UserPreference.UserSelection)
                    Presentation_InitializeComplete = TP.IntializeTablePresentation(_DbConnection, _DbQuery, _
                        gsLanguageFilePath, MaskFolderPath, True)


                    If Presentation_InitializeComplete Then

                        ' Title and subtitle are blanked before SetTitleAndSubtitle is called.
                        TP.Title = String.Empty
                        TP.Subtitle = String.Empty
                        TP.SetTitleAndSubtitle()
                    End If

                Case Presentation.PresentationType.Graph

                    GP = Graph.GraphPresentation.LoadFromSerializeText(serializedText, _DbConnection, _DbQuery)
                    If Me.AreaNId.Length > 0 AndAlso Convert.ToInt32(Me.AreaNId) > 0 Then
                        Dim intAreaAlternateKeyFromDataview As Integer = -1
                        Dim AreaName As String = String.Empty
                        'Fill Area Name 
                        If Not IsNothing(cmbArea.DataSource) Then
                            ' Get Area Name from drop down by Special Area NId 
                            intAreaAlternateKeyFromDataview = CType(Me.cmbArea.DataSource, DataTable).Rows.IndexOf(CType(Me.cmbArea.DataSource, DataTable).Rows.Find(GP.TablePresentation.UserPreference.UserSelection.AreaNIds))
                            If intAreaAlternateKeyFromDataview > -1 Then
                                AreaName = CType(Me.cmbArea.DataSource, DataTable).Rows(intAreaAlternateKeyFromDataview).Item("Area_Name").ToString()
                            End If
                        End If
                    End If
                    UpdateUserSelection(GP.TablePresentation.UserPreference.UserSelection)
                    Presentation_InitializeComplete = GP.IntializeGraphPresentation(_DbConnection, _DbQuery, _
                        gsLanguageFilePath, MaskFolderPath)


                    If Presentation_InitializeComplete Then
                        ' For graphs, the table's title rows are also hidden before the titles are
                        ' blanked and set again.
                        GP.TablePresentation.HideTitleSubtitleRows = True
                        GP.TablePresentation.Title = String.Empty
                        GP.TablePresentation.Subtitle = String.Empty
                        GP.TablePresentation.SetTitleAndSubtitle()

                    End If

                Case Presentation.PresentationType.Map

                    CurrentMap = Map.Map.LoadFromSerializeText(_DbConnection, _DbQuery, serializedText, MaskFolderPath, gsLanguageFilePath)

                    'To avoid excel application opening, when generating a report.
                    CurrentMap.UserPreference.General.ShowExcel = _DbUserPreference.General.ShowExcel
                    UpdateUserSelection(CurrentMap.UserPreference.UserSelection)
                    CurrentMap.DIDataView = New GaltaRio.Lib.DI_LibBAL.UI.DataViewPage.DIDataView(CurrentMap.UserPreference, _
                    _DbConnection, _DbQuery, MaskFolderPath, String.Empty)

                    ' The map gets this form's connection before Initialize, alongside the data
                    ' view just built on the same database.
                    CurrentMap.SetDBConnection(_DbConnection, _DbQuery)
                    Try
                        ' Map initialisation is the only step here whose exception is caught; it
                        ' marks the refresh as failed instead of propagating to Save.
                        Presentation_InitializeComplete = True
                        CurrentMap.Initialize(CurrentMap.ImagePath, CurrentMap.SpatialMapFolder, CurrentMap.CFLPath, chkPreserveLegends.Checked)
                    Catch ex As Exception
                        ExceptionDescription = ex.Message
                        Presentation_InitializeComplete = False
                    End Try
            End Select
        End If
        If Presentation_InitializeComplete Then

            Dim presentationDirectoryPath As String = String.Empty
            Dim presentationFileName As String = String.Empty

            Select Case presentationType

                Case Presentation.PresentationType.Table

                    ' Tables keep an aspect ratio of 1, so their thumbnails use the full
                    ' adaptation size. The time stamp joins year, month, day, hour, minute and
                    ' millisecond, without padding or separators, to give the generated file a
                    ' name distinct from the source's.
                    ImageAspectRatio = 1
                    '1. Time along with data is used to create parameter file name
                    '2. Saving directly in Output folder
                    presentationFileName = System.IO.Path.GetFileNameWithoutExtension(ImageInfo(presentaionIndex, 0)) & _
                        DateTime.Now.Year.ToString() & DateTime.Now.Month.ToString() & DateTime.Now.Day.ToString() & _
                        DateTime.Now.Hour.ToString() & DateTime.Now.Minute.ToString() & DateTime.Now.Millisecond.ToString() & ".xls"

                    ' The returned name is combined with outputFolder; Path.Combine keeps it
                    ' unchanged if it is already a full path.
                    RefreshedGalleryPresentationPath = TP.GeneratePresentation(outputFolder, presentationFileName)

                    presentationDirectoryPath = Path.Combine(outputFolder, RefreshedGalleryPresentationPath)
                    Try
                        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                        ' Failures in the selection sheet are ignored, so the table can still be
                        ' saved.
                        Presentation.InsertSelectionSheet(TP, presentationDirectoryPath, Presentation.PresentationType.Table)
                    Catch ex As Exception

                    Finally
                        Thread.CurrentThread.CurrentCulture = culture
                    End Try


                Case Presentation.PresentationType.Graph

                    '1. Time along with data is used to create parameter file name
                    '2. Saving directly in Output folder
                    presentationFileName = System.IO.Path.GetFileNameWithoutExtension(ImageInfo(presentaionIndex, 0)) & _
                         DateTime.Now.Year.ToString() & DateTime.Now.Month.ToString() & DateTime.Now.Day.ToString() & _
                         DateTime.Now.Hour.ToString() & DateTime.Now.Minute.ToString() & DateTime.Now.Millisecond.ToString() & ".xls"

                    '1. Bypass generate parameter file, if the ShowExcel option is OFF - Creates a blank Excel file
                    '2. Copy the Speadsheet directly from the Templates folder, better formatted sheet
                    '3. Generate Parameter Excel sheet fresh with the data table and the Graph.

                    Try
                        ' With Excel on, the graph workbook starts from the graph template and the
                        ' table data is written into it. With Excel off, the source presentation
                        ' is copied under the new name and redrawn below. A failed copy is
                        ' swallowed and leaves only the folder as the path.
                        If _DbUserPreference.General.ShowExcel Then
                            File.Copy(Path.Combine(gsFldrGraphTemplate, "GraphExcelTemplate.xls"), Path.Combine(outputFolder, presentationFileName))
                            RefreshedGalleryPresentationPath = GP.TablePresentation.GeneratePresentation(outputFolder, presentationFileName)
                        Else
                            File.Copy(ImageInfo(presentaionIndex, 0), Path.Combine(outputFolder, presentationFileName))
                            RefreshedGalleryPresentationPath = presentationFileName
                        End If
                    Catch ioException As IOException

                    End Try
                    presentationDirectoryPath = Path.Combine(outputFolder, RefreshedGalleryPresentationPath)
                    Try
                        ' Without Excel, the chart is rebuilt at 800 by 600 through
                        ' SpreadsheetGear and its title is updated. With Excel,
                        ' clsExcel.DefineChartRange reworks the chart range, and a COM error keeps
                        ' the result from being saved into the gallery.
                        If Not goUserPreference.General.ShowExcel Then
                            If Not String.IsNullOrEmpty(presentationFileName) Then
                                GP.Height = 600
                                GP.Width = 800

                                ' Creating an instance of Chart using COM leave serveral Excel hung Process
                                ' Uses SpreadSheet Gear
                                GP.CreateChartAndSetDataRange(presentationDirectoryPath)
                                GP.UpdateTitle(presentationDirectoryPath)
                            End If
                        Else
                            ' If Excel Option is ON
                            ' Hence Show Excel is ON so try to refresh existing.
                            ' Update Graph Handle LRD MRD issue
                            Try
                                Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")

                                If Not IsNothing(goExcel) Then
                                    clsExcel.DefineChartRange(goExcel, presentationDirectoryPath, GP.TablePresentation.ChartType, GP.TablePresentation.Title, GP.TablePresentation.Subtitle, 0, GP.TablePresentation.DataTableRowCount, LanguageString.GRAPH, ImageInfo(presentaionIndex, 0))
                                End If

                                If _DbUserPreference.General.ShowExcel AndAlso Not IsNothing(goExcel.ExcelApp.ActiveWorkbook) Then

                                    goExcel.ExcelApp.ActiveWorkbook.Close()

                                End If

                            Catch ex As Runtime.InteropServices.COMException

                                ReplacePresentation = False
                            Finally
                                Thread.CurrentThread.CurrentCulture = culture
                            End Try
                        End If

                        ' Create Parameter sheet. Activate Sheet. Open Chart. Get Image.

                        Try
                            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                            Presentation.InsertSelectionSheet(GP, presentationDirectoryPath, Presentation.PresentationType.Graph)
                            ' With Excel on, the generated workbook is opened and its GRAPH sheet
                            ' and first chart are selected. The chart area's width divided by its
                            ' height is kept as ImageAspectRatio for the thumbnail (480 by 320
                            ' gives 1.5), and the workbook is saved.
                            If goUserPreference.General.ShowExcel Then

                                Dim ow_Workbook As Object
                                ow_Workbook = goExcel.ExcelApp.Workbooks.Open(presentationDirectoryPath)
                                ow_Workbook.Sheets(LanguageString.GRAPH).Select
                                goExcel.ExcelApp.Charts.Item(1).Select()
                                'issue CDR-Bugzilla-552
                                'set ImageAspectRatio on form level
                                Dim activeChart As Excel.Chart
                                activeChart = goExcel.ExcelApp.ActiveWorkbook.Charts(1)
                                ImageAspectRatio = activeChart.ChartArea.Width / activeChart.ChartArea.Height
                                goExcel.ExcelApp.ActiveWorkbook.Save()

                            End If
                        Catch ex As Exception

                        Finally
                            Thread.CurrentThread.CurrentCulture = culture
                        End Try


                    Catch ex As Exception

                    Finally
                    End Try


                Case Presentation.PresentationType.Map
                    ' An empty path from map generation counts as a failure, and nothing is saved.
                    presentationDirectoryPath = CurrentMap.GeneratePresentation(outputFolder)

                    If Not String.IsNullOrEmpty(presentationDirectoryPath) Then
                        ' Preserve Dimension of saved graph
                        ImageAspectRatio = CurrentMap.Width / CurrentMap.Height
                        Try
                            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                            Presentation.InsertSelectionSheet(CurrentMap, presentationDirectoryPath, Presentation.PresentationType.Map)
                        Catch ex As Exception

                        Finally
                            Thread.CurrentThread.CurrentCulture = culture
                        End Try
                        If Not _DbUserPreference.General.ShowExcel Then

                            ' With Excel off, a map picture is written to Temp under a
                            ' time-stamped .jpg name; GetPresentationThumbnail later scales that
                            ' file into the thumbnail.
                            ImageFileName = System.IO.Path.GetFileNameWithoutExtension(ImageInfo(presentaionIndex, 0)) & _
                                " - map" & DateTime.Now.Year.ToString() & DateTime.Now.Month.ToString() & DateTime.Now.Day.ToString() & _
                                DateTime.Now.Hour.ToString() & DateTime.Now.Minute.ToString() & DateTime.Now.Millisecond.ToString() & THUMBNAIL_EXTENSION

                            CurrentMap.GetMapImage(gsFldrStock & "Temp\", System.IO.Path.GetFileNameWithoutExtension(ImageFileName), "jpg")
                        End If
                    Else
                        ReplacePresentation = False

                    End If
            End Select
            Try
                Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                ' With Excel on, its workbook is closed before the generated file is copied into
                ' the gallery.
                If ReplacePresentation Then
                    If _DbUserPreference.General.ShowExcel Then
                        goExcel.CloseWorkbook()
                    End If
                    RefreshedPresentationPath = SavePresentationIntoGallery(changedIUSorArea, _
                            presentationDirectoryPath, _
                            ImageInfo(presentaionIndex, 0))

                Else
                    RefreshedPresentationPath = String.Empty
                End If
                ' Only reports go on to replace the picture on the report sheet, through Excel or
                ' SpreadsheetGear according to the ShowExcel preference.
                If RefreshFileType = [Global].ReplicateType.Report AndAlso Not String.IsNullOrEmpty(RefreshedPresentationPath) Then
                    If goUserPreference.General.ShowExcel Then
                        CopyExcelObjects(RefreshedPresentationPath, _
                    presentationType, Path.GetDirectoryName(ImageInfo(presentaionIndex, 0)), presentaionIndex)

                    Else
                        CopySpreadsheetGearObjects(RefreshedPresentationPath, _
                    presentationType, Path.GetDirectoryName(ImageInfo(presentaionIndex, 0)), presentaionIndex)

                    End If
                End If
            Catch ex As Exception

            Finally
                Thread.CurrentThread.CurrentCulture = culture
            End Try

        End If
        ' A failure, whether in initialisation or from a refused replacement, shows the failure
        ' text on the progress window. The message box below appears only for gallery Save and
        ' SaveAs, so advanced batches run on without prompts.
        If (Not Presentation_InitializeComplete Or Not ReplacePresentation) Then
            ProgressControl.Row4.Text = DI_LibBAL.Utility.DILanguage.GetLanguageString("MSG_5") 'Failed To Generate
            ProgressControl.Refresh()
        End If

        If (Not Presentation_InitializeComplete Or Not ReplacePresentation) And (Me.PresentationSaveCall = SaveFrom.Save Or Me.PresentationSaveCall = SaveFrom.SaveAs) Then

            Try
                If RefreshFileType = [Global].ReplicateType.Gallery Then
                    ' The top-most progress window is hidden first, so it does not cover the
                    ' message box.
                    ProgressControl.Hide()
                    UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.FAILED_TO_GENERATE_REFRESHED_PRESENTATION, UC.DI_UCMessageBoxControl.Msg_IconType.Info, UC.DI_UCMessageBoxControl.Msg_ButtonType.Information, True)
                End If

            Catch ex As Exception
            End Try

        End If
        ' The object used for this row is disposed and set to Nothing, so none survives beyond one
        ' refresh.
        Select Case presentationType

            Case Presentation.PresentationType.Table
                TP.Dispose()
                TP = Nothing

            Case Presentation.PresentationType.Graph
                GP.Dispose()
                GP = Nothing
            Case Presentation.PresentationType.Map
                CurrentMap.Dispose()
                CurrentMap = Nothing
        End Select

        Return RefreshedPresentationPath


    End Function
#End Region


#Region "Copy excel objects Function"
    ''' <summary>
    ''' Excel route for a report picture. For each shape whose file name, without extension and
    ''' ignoring case, matches this row's original presentation, the new workbook is opened in
    ''' Excel. A picture is made according to the presentation type, put in at the old shape's
    ''' position and named with the new path, and the old shape is removed.
    ''' </summary>
    Private Sub CopyExcelObjects(ByVal NewPresentationFilePath As String, _
                                      ByVal PresentationType As Presentation.PresentationType, _
                                      ByVal presentationFolder As String, ByVal presentationIndex As Integer)
        Dim NewPresentationName As String = Path.GetFileNameWithoutExtension(NewPresentationFilePath)
        Dim OldPresentationName As String = Path.GetFileNameWithoutExtension(ImageInfo(presentationIndex, 0))

        Dim NewThumbnailPath As String = Path.Combine(msFldrTemp, System.IO.Path.GetFileNameWithoutExtension(NewPresentationFilePath) & THUMBNAIL_EXTENSION)
        ' The stored picture size, taken from the ImageInfo strings, is the box each new picture
        ' is fitted to.
        Dim ImageSize As Size = New Size(ImageInfo(presentationIndex, 3), ImageInfo(presentationIndex, 4))

        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
            goExcel.CloseWorkbook()
        End If

        moAdvanceReportSpreadSheet.GetLock()
        For Each shape As IShape In moAdvanceReportSpreadSheet.ActiveWorksheet.Shapes
            Dim ShapeName As String = shape.Name

            If (OldPresentationName.ToLower = Path.GetFileNameWithoutExtension(ShapeName).ToLower) Then

                goExcel.ExcelApp.Workbooks.Open(NewPresentationFilePath)
                If PresentationType = Presentation.PresentationType.Table Then
                    Me.SelectAllOnSheet()
                    ' Tables are boxed in a square of the larger side, so 300 by 200 becomes 300
                    ' by 300; the copied range is then fitted into it by its own ratio. The square
                    ' is written back into ImageInfo, so later passes over the same row start from
                    ' it.
                    If Convert.ToDouble(ImageInfo(presentationIndex, 3)) > Convert.ToDouble(ImageInfo(presentationIndex, 4)) Then
                        ImageInfo(presentationIndex, 4) = ImageInfo(presentationIndex, 3)
                    Else
                        ImageInfo(presentationIndex, 3) = ImageInfo(presentationIndex, 4)
                    End If

                    ' SelectAllOnSheet puts the table range on the clipboard, and
                    ' SaveClipBoardImage saves it and returns the fitted size.
                    ImageSize = SaveClipBoardImage(NewThumbnailPath, _
                                        New Size(ImageInfo(presentationIndex, 3), ImageInfo(presentationIndex, 4)), True)
                    shape.Delete()
                    InsertImage(NewPresentationFilePath, NewThumbnailPath, shape.Top, shape.Left, ImageSize)

                ElseIf PresentationType = Presentation.PresentationType.Graph Then
                    Try
                        ' If no chart is active, the first chart object on the active sheet is
                        ' activated so its image can be taken.
                        If goExcel.ExcelApp.ActiveChart Is Nothing AndAlso _
                            goExcel.ExcelApp.ActiveSheet.chartobjects.count > 0 Then
                            goExcel.ExcelApp.ActiveSheet.chartObjects(1).activate()
                        End If

                        If Not IsNothing(goExcel.ExcelApp.ActiveChart) Then
                            goExcel.ExcelApp.ActiveChart.ChartArea.Select()
                            Dim image As System.Drawing.Image = clsExcel.GetExcelGraphImage(goExcel, NewPresentationFilePath, 0, 0)
                            image.Save(NewThumbnailPath)
                            shape.Delete()
                            InsertImage(NewPresentationFilePath, _
                                        NewThumbnailPath, _
                                        shape.Top, _
                                        shape.Left, _
                                        New Size(ImageInfo(presentationIndex, 3), ImageInfo(presentationIndex, 4)))
                        End If
                    Catch ex As Exception
                        ' On a graph or map failure, the workbook is closed, the error is shown
                        ' and the method exits.
                        goExcel.CloseWorkbook()
                        ShowErrorMessage(ex)
                        Exit Sub
                    End Try
                ElseIf PresentationType = Presentation.PresentationType.Map Then
                    Try


                        ' Maps are drawn from the saved file at the stored box size.
                        Dim image As System.Drawing.Image = Map.Map.GetCompositeMapImage(NewPresentationFilePath, Path.Combine(gsFldrStock, "Temp"), "jpg", True, True, ImageSize.Width, ImageSize.Height)
                        image.Save(NewThumbnailPath)
                        shape.Delete()
                        InsertImage(NewPresentationFilePath, _
                                    NewThumbnailPath, _
                                    shape.Top, _
                                    shape.Left, _
                                    ImageSize)
                    Catch ex As Exception
                        goExcel.CloseWorkbook()
                        ShowErrorMessage(ex)
                        Exit Sub

                    End Try

                End If
                ' Each matched shape's workbook is closed before the next shape is tested.
                goExcel.CloseWorkbook()
            End If


        Next
        moAdvanceReportSpreadSheet.ReleaseLock()

    End Sub
#End Region

#Region "Copy Spreadsheetgear objects Function"
    ''' <summary>
    ''' SpreadsheetGear version of CopyExcelObjects: builds the table, graph or map image
    ''' without Excel and puts it in place of the matching shape.
    ''' </summary>
    Private Sub CopySpreadsheetGearObjects(ByVal NewPresentationFilePath As String, _
                                      ByVal PresentationType As Presentation.PresentationType, _
                                      ByVal presentationFolder As String, ByVal presentationIndex As Integer)

        ' Here the new picture is inserted at the old shape's position before that shape is
        ' deleted, and a graph is drawn by a fresh GraphPresentation sized to the stored box. A
        ' map failure is shown and the loop continues, while a graph failure ends the method.
        Dim NewPresentationName As String = Path.GetFileNameWithoutExtension(NewPresentationFilePath)
        Dim OldPresentationName As String = Path.GetFileNameWithoutExtension(ImageInfo(presentationIndex, 0))

        Dim NewThumbnailPath As String = Path.Combine(msFldrTemp, System.IO.Path.GetFileNameWithoutExtension(NewPresentationFilePath) & THUMBNAIL_EXTENSION)
        Dim ImageSize As Size = New Size(ImageInfo(presentationIndex, 3), ImageInfo(presentationIndex, 4))


        moAdvanceReportSpreadSheet.GetLock()
        For Each shape As IShape In moAdvanceReportSpreadSheet.ActiveWorksheet.Shapes
            Dim ShapeName As String = shape.Name

            ' Matching is on the file name without extension, ignoring case, so the shape for this
            ' row's original presentation is the one replaced.
            If (OldPresentationName.ToLower = Path.GetFileNameWithoutExtension(ShapeName).ToLower) Then

                If PresentationType = Presentation.PresentationType.Table Then
                    Dim image As System.Drawing.Image = Table.TablePresentation.GetTableImage(NewPresentationFilePath, ImageSize)
                    image.Save(NewThumbnailPath)
                    InsertImage(NewPresentationFilePath, NewThumbnailPath, shape.Top, shape.Left, ImageSize)
                    shape.Delete()

                ElseIf PresentationType = Presentation.PresentationType.Graph Then

                    Try
                        Dim graphPresentation As New Graph.GraphPresentation
                        graphPresentation.Width = ImageSize.Width
                        graphPresentation.Height = ImageSize.Height
                        Dim image As System.Drawing.Image = graphPresentation.GenerateGraphImage(NewPresentationFilePath)
                        image.Save(NewThumbnailPath)
                        ImageSize = New Size(graphPresentation.Width, graphPresentation.Height)
                        InsertImage(NewPresentationFilePath, _
                                    NewThumbnailPath, _
                                    shape.Top, _
                                    shape.Left, _
                                    New Size(ImageInfo(presentationIndex, 3), ImageInfo(presentationIndex, 4)))
                        shape.Delete()

                    Catch ex As Exception
                        ShowErrorMessage(ex)
                        Exit Sub
                    End Try

                ElseIf PresentationType = Presentation.PresentationType.Map Then
                    Try


                        Dim image As System.Drawing.Image = Map.Map.GetCompositeMapImage(NewPresentationFilePath, Path.Combine(gsFldrStock, "Temp"), "jpg", True, True, ImageSize.Width, ImageSize.Height)
                        image.Save(NewThumbnailPath)
                        InsertImage(NewPresentationFilePath, _
                                      NewThumbnailPath, _
                                      shape.Top, _
                                      shape.Left, _
                                      ImageSize)
                        shape.Delete()
                    Catch ex As Exception
                        ShowErrorMessage(ex)
                    End Try
                End If
            End If
        Next
        moAdvanceReportSpreadSheet.ReleaseLock()

    End Sub
#End Region

#Region "Select All on Sheet"
    ''' <summary>
    ''' Puts the used range of the first sheet on the clipboard. The last row and last column are
    ''' found by searching backwards from A1 for any value, which wraps round to the end of the
    ''' sheet; if the last value is in row 40 and the last filled column is F, A1:F40 is copied. An
    ''' empty sheet or any Excel error shows a message instead.
    ''' </summary>
    Private Sub SelectAllOnSheet()

        Try
            ' Retained old method
            goExcel.ExcelApp.Worksheets(1).Select()

            Dim KiFC_LastColumn As String
            Dim KiFC_LastRow As String

            KiFC_LastRow = goExcel.ExcelApp.ActiveWorkbook.ActiveSheet.Cells.Find(What:="*", After:=goExcel.ExcelApp.ActiveWorkbook.ActiveSheet.Range("A1"), LookIn:=Excel.XlFindLookIn.xlValues, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlPrevious).Row
            KiFC_LastColumn = goExcel.ExcelApp.ActiveWorkbook.ActiveSheet.Cells.Find(What:="*", After:=goExcel.ExcelApp.ActiveWorkbook.ActiveSheet.Range("A1"), LookIn:=Excel.XlFindLookIn.xlValues, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByColumns, SearchDirection:=Excel.XlSearchDirection.xlPrevious).Column

            goExcel.ExcelApp.ActiveSheet.Range(goExcel.ExcelApp.ActiveSheet.Cells(1, 1), goExcel.ExcelApp.ActiveSheet.Cells(Convert.ToInt32(KiFC_LastRow), Convert.ToInt32(KiFC_LastColumn))).Select()
            goExcel.ExcelApp.Selection.Copy()
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub
#End Region

#Region " Image Functions..."

    ''' <summary>
    ''' Saves the clipboard bitmap to the given file and returns the size to show it at: the box
    ''' fitted to the bitmap's ratio when setAspectRatio is True, otherwise the box itself. If the
    ''' clipboard holds no bitmap, nothing is saved and an empty size is returned.
    ''' </summary>
    Private Function SaveClipBoardImage(ByVal ImageFilePath As String, ByVal imagesize As Size, ByVal setAspectRatio As Boolean) As Size

        Dim iData As IDataObject = Clipboard.GetDataObject()
        Dim TableImageSize As Size

        ' Determines whether the data is in a format you can use. 
        If iData.GetDataPresent(DataFormats.Bitmap) Then
            Dim bmap As Bitmap = CType(Clipboard.GetDataObject().GetData(DataFormats.Bitmap.ToString, True), Bitmap)
            bmap.Save(ImageFilePath)

            If setAspectRatio Then imagesize = GetProponateSize(bmap.Size, imagesize)
            TableImageSize = New Size(imagesize.Width, imagesize.Height)
        End If

        Return TableImageSize

    End Function

    ''' <summary>
    ''' Fits an image's ratio inside a box by shrinking one side. Wide images keep the width, so 400
    ''' by 200 (ratio 2) in 300 by 300 gives 300 by 150. Tall images keep the height, so 200 by 400
    ''' (ratio 0.5) gives 150 by 300. An exception leaves the box as given.
    ''' </summary>
    Private Function GetProponateSize(ByVal presentationImageSize As Size, ByVal requiredSize As Size) As Size


        Dim resizeImageSize As New Size(requiredSize.Width, requiredSize.Height)
        Dim AspectRatio As Single
        Try
            AspectRatio = CType(presentationImageSize.Width / presentationImageSize.Height, Single)
            If AspectRatio > 1 Then
                resizeImageSize.Height = CType(requiredSize.Height / AspectRatio, Single)
            Else
                resizeImageSize.Width = CType(requiredSize.Width * AspectRatio, Single)
            End If
        Catch ex As Exception

        End Try


        Return resizeImageSize

    End Function

    ''' <summary>
    ''' Adds a picture at the given position and size, and names the newest shape with the
    ''' presentation path; later validation and refreshes find the link by that name. It then
    ''' selects the cell under the picture's lower-right corner. Callers hold the view lock.
    ''' </summary>
    Private Sub InsertImage(ByVal presentationPath As String, ByVal ImagePath As String, ByVal top As Double, ByVal left As Double, ByVal ImageSize As Size)
        Dim selectionAddress As String = String.Empty

        moAdvanceReportSpreadSheet.ActiveWorksheet.Shapes.AddPicture(ImagePath, left, top, ImageSize.Width, ImageSize.Height)
        ' The loop starts at the last shape, which is the picture just added, and exits after one
        ' pass.
        For Index As Integer = moAdvanceReportSpreadSheet.ActiveWorksheet.Shapes.Count - 1 To 0 Step -1
            moAdvanceReportSpreadSheet.ActiveWorksheet.Shapes(Index).Name = presentationPath
            selectionAddress = moAdvanceReportSpreadSheet.ActiveWorksheet.Shapes(Index).BottomRightCell.Address
            Exit For
        Next

        moAdvanceReportSpreadSheet.ActiveWorksheet.Cells(selectionAddress).Select()
    End Sub

    ''' <summary>
    ''' Used when a row could not be refreshed. It removes the picture whose name matches the row's
    ''' file path, ignoring case, and draws a white rectangle with a black one-point outline at the
    ''' row's left, top, width and height. The rectangle is not named with the path.
    ''' </summary>
    Private Sub InsertBlankImage(ByVal presentationIndex As Integer)
        moAdvanceReportSpreadSheet.GetLock()
        For Each sheetImage As IShape In moAdvanceReportSpreadSheet.ActiveWorksheet.Shapes
            Dim ReportImage As String = sheetImage.Name
            If (ReportImage.ToLower = ImageInfo(presentationIndex, 0).ToLower) Then
                sheetImage.Delete()
                Exit For

            End If
        Next
        Dim sheetShapes As IShapes = moAdvanceReportSpreadSheet.ActiveWorksheet.Shapes
        ' AddShape takes left before top, so ImageInfo column 2 is passed before column 1.
        Dim shape As IShape = sheetShapes.AddShape(AutoShapeType.Rectangle, ImageInfo(presentationIndex, 2), ImageInfo(presentationIndex, 1), ImageInfo(presentationIndex, 3), ImageInfo(presentationIndex, 4))
        Dim shapeFill As IFillFormat = shape.Fill
        shapeFill.ForeColor.RGB = System.Drawing.Color.White

        Dim Lineformat As ILineFormat = shape.Line
        Lineformat.ForeColor.RGB = System.Drawing.Color.Black
        Lineformat.Weight = 1

        moAdvanceReportSpreadSheet.ReleaseLock()
    End Sub

#End Region

#Region " Presentation Save Functions..."

    ''' <summary>
    ''' Refreshes every filled ImageInfo row, with the area combo's text as the naming prefix. A row
    ''' that fails is replaced by a blank rectangle, and a successful row records its source in
    ''' SelectedPresentationPath. Returns the result of the last row handled, so a failing last row
    ''' gives an empty result even if earlier rows worked.
    ''' </summary>
    Private Function GenerateReport(ByVal imageInfo As String(,), ByVal basePresentationPath As String()) As String
        Dim refreshedPresentationPath As String = String.Empty
        Dim imageIndex As Integer
        With Me
            For imageIndex = 0 To imageInfo.GetLength(0) - 1
                If Not String.IsNullOrEmpty(imageInfo(imageIndex, 0)) Then
                    'Bug#-807 
                    'Refresh thumbnail of report and show updated thumbnail on UI.
                    refreshedPresentationPath = .RefreshPresentation(imageIndex, _
                                    msFldrTemp, .cmbArea.Text)
                    If (String.IsNullOrEmpty(refreshedPresentationPath)) Then
                        InsertBlankImage(imageIndex)
                    Else
                        'Bug#-1709.
                        'In case of report, to delete original thumbnail, excel file and conatined 
                        'generated graph files.
                        SelectedPresentationPath = imageInfo(imageIndex, 0)
                    End If
                End If
            Next imageIndex
        End With
        Return refreshedPresentationPath
    End Function

    ''' <summary>
    ''' Same as GenerateReport, but with the IUS combo's text as the naming prefix.
    ''' </summary>
    Private Function GenerateIUSReport(ByVal imageInfo As String(,), ByVal basePresentationPath As String()) As String
        Dim refreshedPresentationPath As String = String.Empty
        Dim imageIndex As Integer
        With Me
            For imageIndex = 0 To imageInfo.GetLength(0) - 1
                If Not String.IsNullOrEmpty(imageInfo(imageIndex, 0)) Then
                    'Bug#-807 
                    'Refresh thumbnail of report and show updated thumbnail on UI.
                    refreshedPresentationPath = .RefreshPresentation(imageIndex, _
                                    msFldrTemp, .cmbIUS.Text)
                    If String.IsNullOrEmpty(refreshedPresentationPath) Then
                        Me.InsertBlankImage(imageIndex)
                    Else
                        'Bug#-1709.
                        'In case of report, to delete original thumbnail, excel file and conatined 
                        'generated graph files.
                        SelectedPresentationPath = imageInfo(imageIndex, 0)
                    End If

                End If
            Next imageIndex
        End With
        Return refreshedPresentationPath
    End Function

    ''' <summary>
    ''' Copies a generated workbook beside its source under a final name, makes its thumbnail and
    ''' registers it in the gallery database. For advanced saves and for reports the name is
    ''' derived: the old area is swapped for presentationPrefix, or indicator plus subgroup is used.
    ''' The name then gets a type suffix if needed, is cut to a valid length and is prefixed with
    ''' Copy Of until unused. A plain gallery Save or SaveAs keeps the source's base name and
    ''' overwrites the file. Returns the saved path, or empty on any exception.
    ''' </summary>
    Private Function SavePresentationIntoGallery(ByVal presentationPrefix As String, ByVal tempPresentationPath As String, ByVal basePresentation As String) As String

        Dim srRefreshedPresentationPath As String = String.Empty
        Dim presentationFileName As String
        Dim extension As String
        Try
            presentationFileName = System.IO.Path.GetFileNameWithoutExtension(basePresentation)
            SelectedPresentationPath = basePresentation
            ' The variable extension holds the source's folder, which is where the result is
            ' written.
            extension = Path.GetDirectoryName(SelectedPresentationPath)


            If PresentationSaveCall = SaveFrom.Advance Or RefreshFileType = [Global].ReplicateType.Report Then
                If Not String.IsNullOrEmpty(Me.RefreshedPresentationAreaName) Then
                    ' Example with prefix East: North survey - Table with old area North gives
                    ' East survey - table, because the whole name is lower-cased first; Survey -
                    ' Table, which lacks the old area, gives East - Survey - Table.
                    If presentationFileName.ToLower.Contains(Me.RefreshedPresentationAreaName.ToLower) Then
                        presentationFileName = presentationFileName.ToLower.Replace(Me.RefreshedPresentationAreaName.ToLower, presentationPrefix)

                    Else
                        presentationFileName = presentationPrefix + " - " + presentationFileName.Trim
                    End If
                    ' Refreshed report should have flexibility (open 1996 map report for year 1976 indicator)
                Else
                    ' Error in renaming of report/gallery items
                    If Not String.IsNullOrEmpty(Me.RefreshedPresentationIndicatorName) Then
                        ' Indicator naming: Literacy rate_{#}_Percent_{#}_Total gives Literacy
                        ' rate Total. A value with fewer than three parts leaves the name
                        ' unchanged.
                        Dim IndicatorNames As String()
                        IndicatorNames = DICommon.SplitString(Me.RefreshedPresentationIndicatorName, "_{#}_")

                        Try

                            presentationFileName = (IndicatorNames(0).Trim & " " & IndicatorNames(2))


                        Catch ex As Exception

                        End Try
                    End If


                End If
                ' When the derived name is classed as Dynamic_Report, a suffix for the source's
                ' own type is added; these are the same suffixes btnSaveAs_Click appends.
                If Presentation.GetPresentationType(presentationFileName & ".xls") = Presentation.PresentationType.Dynamic_Report Then
                    Select Case Presentation.GetPresentationType(Me.SelectedPresentationPath)
                        Case Presentation.PresentationType.Table
                            presentationFileName = presentationFileName + " - Table"

                        Case Presentation.PresentationType.Graph
                            presentationFileName = presentationFileName + " - Graph"

                        Case Presentation.PresentationType.Map
                            presentationFileName = presentationFileName + " - Map"

                        Case Else
                            '"No action"
                    End Select
                End If
                'Length problem issue
                presentationFileName = DICommon.GetValidFileName(presentationFileName)
                presentationFileName = DICommon.GetValidLengthFileName(extension, Path.GetFileNameWithoutExtension(presentationFileName), Presentation.GetPresentationType(presentationFileName & ".xls"))

                ' Each Copy Of prefix is followed by a new length check, so a long name may be cut
                ' again.
                While (IO.File.Exists(Path.Combine(extension, Path.GetFileName(DICommon.GetValidFileName(presentationFileName) & ".xls"))))
                    presentationFileName = "Copy Of " & presentationFileName
                    presentationFileName = DICommon.GetValidLengthFileName(extension, Path.GetFileNameWithoutExtension(presentationFileName), Presentation.GetPresentationType(presentationFileName & ".xls"))

                End While
            End If
            ' The final path is the source's folder plus the valid name with .xls.
            presentationFileName = Path.Combine(extension, Path.GetFileName(DICommon.GetValidFileName(presentationFileName & ".xls")))
            ProgressControl.Row4.Text = Path.GetFileName(presentationFileName)
            ProgressControl.Refresh()

            ' Overwrites any file of that name; for a plain Save this is the source itself.
            File.Copy(tempPresentationPath, presentationFileName, True)

            GetPresentationThumbnail(presentationFileName, presentationType:=Presentation.GetPresentationType(presentationFileName))

            ' Registration happens only when the gallery database file exists, and a returned key
            ' of 0 raises no event.
            If File.Exists(Path.Combine(gsFldrSystem, "GalleryPresentation.mdb")) Then

                Dim presentationAlternateKey As Integer = UpdatePresentationDb.AddPresentationToGalleryDatabase(presentationFileName, Path.Combine(gsFldrSystem, "GalleryPresentation.mdb"))
                If presentationAlternateKey <> 0 Then

                    'Register Alternate Key generated by database with gallery storage structure.
                    RaiseEvent AddPresentationToGallery(presentationAlternateKey, presentationFileName)
                End If

            End If

            srRefreshedPresentationPath = presentationFileName

        Catch ex As Exception

        End Try

        Return srRefreshedPresentationPath
    End Function
#End Region

#Region "Get the Thumbnail image for the selected slide"

    ''' <summary>
    ''' Writes presentationPath's thumbnail beside it, named as its base name plus .jpg. The
    ''' adaptation's box is shrunk by ImageAspectRatio: a ratio of 2 turns 120 by 120 into 120 by
    ''' 60, and a ratio of 0.5 turns it into 60 by 120. With Excel on, clsExcel renders the image.
    ''' Without Excel, tables and graphs are drawn from the file, and maps are scaled from the
    ''' picture RefreshPresentation left in Temp. Errors are written only to the console.
    ''' </summary>
    Private Sub GetPresentationThumbnail(ByVal presentationPath As String, _
                                         ByVal presentationType As Presentation.PresentationType)
        Dim image As Image
        Dim ThumbnailImageFromSerializeText As System.Drawing.Image
        Dim ThumbnailImageSize As Size
        Try
            ThumbnailImageSize = goAdaptation.Presentation.ThumbnailImageSize
            'Thumnail BeingSquare Instea of AspectRation
            If Me.ImageAspectRatio > 1 Then
                ThumbnailImageSize.Height = CType(ThumbnailImageSize.Height / Me.ImageAspectRatio, Single)
            Else
                ThumbnailImageSize.Width = CType(ThumbnailImageSize.Width * Me.ImageAspectRatio, Single)
            End If
            If Me._DbUserPreference.General.ShowExcel Then

                If Not IsNothing(goExcel) Then


                    ThumbnailImageFromSerializeText = clsExcel.GetPresentationImage(goExcel, _
                        presentationPath, _
                        presentationType, _
                        ImageFormat.Jpeg, _
                    ThumbnailImageSize)


                    If Not IsNothing(ThumbnailImageFromSerializeText) Then
                        If System.IO.File.Exists(Path.Combine(System.IO.Path.GetDirectoryName(presentationPath), System.IO.Path.GetFileNameWithoutExtension(presentationPath) & THUMBNAIL_EXTENSION)) Then

                            System.IO.File.Delete(Path.Combine(System.IO.Path.GetDirectoryName(presentationPath), System.IO.Path.GetFileNameWithoutExtension(presentationPath) & THUMBNAIL_EXTENSION))
                        End If

                        ThumbnailImageFromSerializeText.Save(Path.Combine(System.IO.Path.GetDirectoryName(presentationPath), System.IO.Path.GetFileNameWithoutExtension(presentationPath) & THUMBNAIL_EXTENSION))
                    End If
                End If
            Else

                ' Data is being stored in excel sheet
                Select Case presentationType
                    Case Presentation.PresentationType.Table

                        Table.TablePresentation.SaveTableImage(presentationPath, Path.Combine(System.IO.Path.GetDirectoryName(presentationPath), System.IO.Path.GetFileNameWithoutExtension(presentationPath) & THUMBNAIL_EXTENSION), ThumbnailImageSize)
                    Case Presentation.PresentationType.Graph

                        ' A report refresh has released GP by the time it redraws the linked
                        ' graphs' thumbnails, and a new graph draws them from their files.
                        If GP Is Nothing Then GP = New Graph.GraphPresentation
                        GP.Width = ThumbnailImageSize.Width
                        GP.Height = ThumbnailImageSize.Height
                        GP.GenerateGraphImageFromExcel(presentationPath, Path.Combine(System.IO.Path.GetDirectoryName(presentationPath), System.IO.Path.GetFileNameWithoutExtension(presentationPath) & THUMBNAIL_EXTENSION))

                    Case Presentation.PresentationType.Map

                        ' Reads the map picture named by ImageFileName, which is the last map
                        ' RefreshPresentation drew.
                        Dim filePath As String = Path.Combine(gsFldrStock & "Temp\", Me.ImageFileName)
                        image = System.Drawing.Image.FromFile(filePath)

                        ThumbnailImageFromSerializeText = ScaleByPixels(image, ThumbnailImageSize.Width, ThumbnailImageSize.Height)

                        Dim ThumbnailImagePath As String = Path.Combine(System.IO.Path.GetDirectoryName(presentationPath), System.IO.Path.GetFileNameWithoutExtension(presentationPath) & THUMBNAIL_EXTENSION)

                        ThumbnailImageFromSerializeText.Save(ThumbnailImagePath)

                        ' Disposing the source releases the lock that Image.FromFile keeps on the
                        ' Temp file.
                        image.Dispose()

                End Select

            End If
        Catch ex As Exception
            Console.Write(ex.Message)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Looks up the presentation's stored IUS in the IUS combo's table. Where the title or subtitle
    ''' equals that row's indicator, unit or subgroup text, ignoring case, it puts in the selected
    ''' row's text, trying the title first for each. Returns the same object, or Nothing if anything
    ''' raises, for instance when a stored list such as 12,15 makes the filter invalid.
    ''' </summary>
    Private Function ChangeTitleSubtitleForTable(ByVal tablePresentation As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.TablePresentation) As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.TablePresentation

        Dim changedtbPresentation As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.TablePresentation = Nothing

        Try
            Dim dr As DataRow() = New DataRow(0) {}
            dr = CType(cmbIUS.DataSource, DataTable).Select("IUSNId = " & tablePresentation.UserPreference.UserSelection.IndicatorNIds)
            If dr.Length > 0 Then

                If tablePresentation.Title.ToLower = dr(0).Item("Indicator_Name").ToString.ToLower Then
                    tablePresentation.Title = cmbIUS.SelectedRow.Cells("Indicator_Name").Text
                ElseIf tablePresentation.Subtitle.ToLower = dr(0).Item("Indicator_Name").ToString.ToLower Then
                    tablePresentation.Subtitle = cmbIUS.SelectedRow.Cells("Indicator_Name").Text
                End If

                If tablePresentation.Title.ToLower = dr(0).Item("Unit_Name").ToString.ToLower Then
                    tablePresentation.Title = cmbIUS.SelectedRow.Cells("Unit_Name").Text
                ElseIf tablePresentation.Subtitle.ToLower = dr(0).Item("Unit_Name").ToString.ToLower Then
                    tablePresentation.Subtitle = cmbIUS.SelectedRow.Cells("Unit_Name").Text
                End If

                If tablePresentation.Title.ToLower = dr(0).Item("Subgroup_Val").ToString.ToLower Then
                    tablePresentation.Title = cmbIUS.SelectedRow.Cells("Subgroup_Val").Text
                ElseIf tablePresentation.Subtitle.ToLower = dr(0).Item("Subgroup_Val").ToString.ToLower Then
                    tablePresentation.Subtitle = cmbIUS.SelectedRow.Cells("Subgroup_Val").Text
                End If
            End If

            changedtbPresentation = tablePresentation
        Catch ex As Exception
            changedtbPresentation = Nothing
        End Try
        Return changedtbPresentation

    End Function

    ''' <summary>
    ''' Graph form of ChangeTitleSubtitleForTable, working on the title and subtitle of the graph's
    ''' table presentation.
    ''' </summary>
    Private Function ChangeTitleSubtitleForGraph(ByVal graphPresentation As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph.GraphPresentation) As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph.GraphPresentation

        Dim changedGPPresentation As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph.GraphPresentation = Nothing

        Try

            Dim dr As DataRow() = New DataRow(0) {}
            dr = CType(cmbIUS.DataSource, DataTable).Select("IUSNId = " & graphPresentation.TablePresentation.UserPreference.UserSelection.IndicatorNIds)
            If dr.Length > 0 Then

                If graphPresentation.TablePresentation.Title.ToLower = dr(0).Item("Indicator_Name").ToString.ToLower Then
                    graphPresentation.TablePresentation.Title = cmbIUS.SelectedRow.Cells("Indicator_Name").Text
                ElseIf graphPresentation.TablePresentation.Subtitle.ToLower = dr(0).Item("Indicator_Name").ToString.ToLower Then
                    graphPresentation.TablePresentation.Subtitle = cmbIUS.SelectedRow.Cells("Indicator_Name").Text
                End If

                If graphPresentation.TablePresentation.Title.ToLower = dr(0).Item("Unit_Name").ToString.ToLower Then
                    graphPresentation.TablePresentation.Title = cmbIUS.SelectedRow.Cells("Unit_Name").Text
                ElseIf graphPresentation.TablePresentation.Subtitle.ToLower = dr(0).Item("Unit_Name").ToString.ToLower Then
                    graphPresentation.TablePresentation.Subtitle = cmbIUS.SelectedRow.Cells("Unit_Name").Text
                End If

                If graphPresentation.TablePresentation.Title.ToLower = dr(0).Item("Subgroup_Val").ToString.ToLower Then
                    graphPresentation.TablePresentation.Title = cmbIUS.SelectedRow.Cells("Subgroup_Val").Text
                ElseIf graphPresentation.TablePresentation.Subtitle.ToLower = dr(0).Item("Subgroup_Val").ToString.ToLower Then
                    graphPresentation.TablePresentation.Subtitle = cmbIUS.SelectedRow.Cells("Subgroup_Val").Text
                End If
            End If

            changedGPPresentation = graphPresentation
        Catch ex As Exception
            changedGPPresentation = Nothing
        End Try
        Return changedGPPresentation

    End Function

    ''' <summary>
    ''' Map form of ChangeTitleSubtitleForTable, working on the map's own title and subtitle.
    ''' </summary>
    Private Function ChangeTitleSubtitleForMap(ByVal mapPresentation As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map) As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map

        Dim changedmapPresentation As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map = Nothing

        Try

            Dim dr As DataRow() = CType(cmbIUS.DataSource, DataTable).Select("IUSNId = " & mapPresentation.UserPreference.UserSelection.IndicatorNIds)
            If dr.Length > 0 Then

                If mapPresentation.Title.ToLower = dr(0).Item("Indicator_Name").ToString.ToLower Then
                    mapPresentation.Title = cmbIUS.SelectedRow.Cells("Indicator_Name").Text
                ElseIf mapPresentation.Subtitle.ToLower = dr(0).Item("Indicator_Name").ToString.ToLower Then
                    mapPresentation.Subtitle = cmbIUS.SelectedRow.Cells("Indicator_Name").Text
                End If

                If mapPresentation.Title.ToLower = dr(0).Item("Unit_Name").ToString.ToLower Then
                    mapPresentation.Title = cmbIUS.SelectedRow.Cells("Unit_Name").Text
                ElseIf mapPresentation.Subtitle.ToLower = dr(0).Item("Unit_Name").ToString.ToLower Then
                    mapPresentation.Subtitle = cmbIUS.SelectedRow.Cells("Unit_Name").Text
                End If

                If mapPresentation.Title.ToLower = dr(0).Item("Subgroup_Val").ToString.ToLower Then
                    mapPresentation.Title = cmbIUS.SelectedRow.Cells("Subgroup_Val").Text
                ElseIf mapPresentation.Subtitle.ToLower = dr(0).Item("Subgroup_Val").ToString.ToLower Then
                    mapPresentation.Subtitle = cmbIUS.SelectedRow.Cells("Subgroup_Val").Text
                End If
            End If

            changedmapPresentation = mapPresentation
        Catch ex As Exception
            changedmapPresentation = Nothing
        End Try
        Return changedmapPresentation

    End Function

    ''' <summary>
    ''' Writes the form's choices into a stored selection before it is initialised. The area is set
    ''' only for an AreaNId above 0, along with its Area_ID when the combo's table has the row.
    ''' Periods are set only when a year other than the placeholder is chosen. The indicator and its
    ''' GId are set only when the presentation shows IUS and SingleIUS is True. Any error is written
    ''' to the console, and the updates made so far remain.
    ''' </summary>
    Private Sub UpdateUserSelection(ByVal userSelection As GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection)
        Try
            If Me.AreaNId.Length > 0 AndAlso Convert.ToInt32(Me.AreaNId) > 0 Then
                userSelection.AreaNIds = Me.AreaNId

                Dim dTable As DataTable = CType(cmbArea.DataSource, DataTable)
                Dim dr As DataRow() = dTable.Select("Area_NId=" & Me.AreaNId)
                If dr.Length > 0 Then
                    userSelection.AreaIds = dr(0).Item("Area_ID").ToString
                End If

            End If
            Dim TimePeriodNIds As String = Me.GetSelectedTimePeriodNIds()
            If TimePeriodNIds.Length > 0 Then
                userSelection.TimePeriodNIds = TimePeriodNIds
                userSelection.TimePeriods = Me.TimePeriod
            End If

            If userSelection.ShowIUS AndAlso Me.SingleIUS Then
                Dim IUSGId As String = String.Empty
                ' The GId is read from the database for the selected NId, so the selection carries
                ' both; if no row is returned, the GId is left empty.
                Dim strSQL As String = _DbQuery.IUS.GetIUSGIds(Me.cmbIUS.Value.ToString(), _DbConnection.ConnectionStringParameters.ServerType)

                Dim dr As IDataReader = _DbConnection.ExecuteReader(strSQL)
                If dr.Read() Then
                    IUSGId = dr.Item(0).ToString()
                End If
                userSelection.IndicatorNIds = Me.cmbIUS.Value.ToString
                userSelection.IndicatorGIds = IUSGId
                dr.Close()

            End If

            ' Refresh Gallery if User Selection of MRD true 
            If chkMRD.CheckState = CheckState.Indeterminate Then
                ' Indeterminate keeps each presentation's own MRD flag, while Checked and
                ' Unchecked force it.
                userSelection.DataViewFilters.MostRecentData = userSelection.DataViewFilters.MostRecentData
            ElseIf chkMRD.CheckState = CheckState.Checked Then
                userSelection.DataViewFilters.MostRecentData = True
            Else
                userSelection.DataViewFilters.MostRecentData = False
            End If
        Catch ex As Exception
            Console.Write(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the NIds of the chosen periods, comma-separated, and sets TimePeriod to their names
    ''' joined with {[#]}. Index 0 of each combo is the placeholder. If both are at 0, the result is
    ''' empty, meaning no change. If one is chosen, that period alone is used. If both are chosen,
    ''' every row between the two indexes is included, whichever index is larger. For example, From
    ''' at 4 and To at 2, with NIds 7, 8 and 9 in rows 2 to 4, gives 7,8,9.
    ''' </summary>
    Private Function GetSelectedTimePeriodNIds() As String

        Dim TimePeriodNIds As String = String.Empty
        Try
            If Me.cmbYearFrom.SelectedIndex = 0 AndAlso Me.cmbYearTo.SelectedIndex = 0 Then
                TimePeriod = String.Empty
                TimePeriodNIds = String.Empty
            ElseIf Me.cmbYearFrom.SelectedIndex <> 0 AndAlso Me.cmbYearTo.SelectedIndex = 0 Then
                TimePeriod = Me.cmbYearFrom.Text
                TimePeriodNIds = Me.cmbYearFrom.SelectedValue.ToString()
            ElseIf Me.cmbYearFrom.SelectedIndex = 0 AndAlso Me.cmbYearTo.SelectedIndex <> 0 Then
                TimePeriod = Me.cmbYearTo.Text
                TimePeriodNIds = Me.cmbYearTo.SelectedValue.ToString()
            ElseIf Me.cmbYearFrom.SelectedIndex <> 0 AndAlso Me.cmbYearTo.SelectedIndex <> 0 Then
                Dim startingYear As Integer
                Dim endYear As Integer

                If Not IsNothing(Me.cmbYearFrom.DataSource) Then
                    startingYear = Math.Min(Me.cmbYearFrom.SelectedIndex, Me.cmbYearTo.SelectedIndex)
                    endYear = Math.Max(Me.cmbYearFrom.SelectedIndex, Me.cmbYearTo.SelectedIndex)

                    TimePeriod = String.Empty
                    For index As Integer = startingYear To endYear
                        ' Rows come from cmbYearFrom's table for both ends, so the span is by list
                        ' position, not by period value.
                        TimePeriod = TimePeriod & "{[#]}" & CType(Me.cmbYearFrom.DataSource, DataTable).Rows(index).Item("TimePeriod").ToString
                        TimePeriodNIds = TimePeriodNIds & "," & CType(Me.cmbYearFrom.DataSource, DataTable).Rows(index).Item("TimePeriod_NId").ToString
                    Next
                    ' Each part was added with a leading separator, so the first separator is
                    ' dropped.
                    If TimePeriodNIds.StartsWith(",") Then
                        TimePeriodNIds = TimePeriodNIds.Substring(1)
                    End If
                    If TimePeriod.StartsWith("{[#]}") Then
                        TimePeriod = TimePeriod.Substring("{[#]}".Length)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        Return TimePeriodNIds
    End Function

    ''' <summary>
    ''' Shows the progress window on top and centred, hides this form and lets the message loop
    ''' paint once, because the refresh then runs on the UI thread.
    ''' </summary>
    Private Sub ShowProgressBar()
        ProgressControl.TopMost = True
        ProgressControl.StartPosition = FormStartPosition.CenterScreen
        ProgressControl.RunProgressBar(0, 100)
        ProgressControl.Show()
        Me.Hide()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs the refresh chosen by RefreshFileType. For a gallery file, SelectedPresentationPath
    ''' must exist; it becomes ImageInfo's only row, with zero geometry. RefreshPresentation then
    ''' runs once per chosen area, once per chosen indicator, or once for the current combo state. A
    ''' report goes to RefreshReportThumbnail. The progress window is hidden at the end.
    ''' </summary>
    Private Sub Save()

        ShowProgressBar()

        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Dim ArearefreshedPresentationPath As String
        Dim IUSrefreshedPresentationPath As String
        Select Case Me.RefreshFileType

            Case [Global].ReplicateType.Gallery

                If System.IO.File.Exists(Me.SelectedPresentationPath) Then

                    ReDim ImageInfo(0, 4)
                    ImageInfo(0, 0) = Me.SelectedPresentationPath
                    ImageInfo(0, 1) = "0"
                    ImageInfo(0, 2) = "0"
                    ImageInfo(0, 3) = "0"
                    ImageInfo(0, 4) = "0"
                    If Not IsNothing(SelectedArea) AndAlso SelectedArea.Count > 0 Then


                        TotalRefreshCount = SelectedArea.Count()
                        RefreshedPresentationIndicatorName = String.Empty
                        Dim presentationPath As String = Me.SelectedPresentationPath
                        For Each item As KeyValuePair(Of Integer, String) In SelectedArea
                            Try
                                RefreshCount += 1
                                ProgressControl.Row2.Text = Me.Generating & "   " & RefreshCount.ToString & " \ " & TotalRefreshCount.ToString
                                ProgressControl.Row3.Text = item.Value
                                ProgressControl.Row4.Text = String.Empty

                                ' Setting AreaNId and the combo before the call is how the area
                                ' reaches UpdateUserSelection, and DoEvents lets the progress rows
                                ' paint. The area name is the prefix that replaces
                                ' RefreshedPresentationAreaName, which btnAreaAdvanced_Click set
                                ' from the combo.
                                Me.AreaNId = item.Key.ToString
                                Me.cmbArea.SelectedValue = Convert.ToInt32(item.Key)
                                Application.DoEvents()

                                ArearefreshedPresentationPath = RefreshPresentation(0, msFldrTemp, item.Value.ToString)
                                ' Excel workbooks left open are closed between entries; errors are
                                ' ignored and the culture is restored.
                                Try
                                    Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                                    If goUserPreference.General.ShowExcel AndAlso goExcel.ExcelApp.Workbooks.Count > 0 Then
                                        goExcel.ExcelApp.Workbooks.Close()
                                    End If
                                Catch ex As Exception

                                Finally
                                    Thread.CurrentThread.CurrentCulture = culture
                                End Try

                                ProgressControl.SetProgressBarValue((RefreshCount / TotalRefreshCount) * 100)
                            Catch ex As Exception

                            End Try

                        Next
                    ElseIf Not IsNothing(SelectedIndicator) AndAlso SelectedIndicator.Count > 0 Then
                        TotalRefreshCount = SelectedIndicator.Count()
                        RefreshedPresentationAreaName = String.Empty
                        Dim presentationPath As String = Me.SelectedPresentationPath

                        'IUS Image Save: Start
                        Dim imgClrLogoPath As String
                        ' Copies the presentation's current thumbnail beside it under a name built
                        ' from DateTime.Today. Today has no time of day, so its millisecond and
                        ' minute are 0, and the name is 00 followed by the year and .jpg. A copy
                        ' failure is ignored.
                        imgClrLogoPath = Path.Combine(Path.GetDirectoryName(Me.SelectedPresentationPath), Path.GetFileNameWithoutExtension(Me.SelectedPresentationPath) & THUMBNAIL_EXTENSION)

                        Dim strFilePath As String = Path.GetDirectoryName(Me.SelectedPresentationPath)
                        Dim strFileName As String = System.DateTime.Today.Millisecond.ToString() & System.DateTime.Today.Minute.ToString() & System.DateTime.Today.Year.ToString() & THUMBNAIL_EXTENSION
                        Dim imgClrBackLogoPath As String
                        imgClrBackLogoPath = Path.Combine(strFilePath, strFileName)
                        Try
                            System.IO.File.Copy(imgClrLogoPath, imgClrBackLogoPath, True)
                        Catch ex As Exception
                        End Try
                        'IUS Image Save: End

                        For Each item As KeyValuePair(Of Integer, String) In SelectedIndicator

                            Try
                                ' The entry's value splits into indicator, unit and subgroup for
                                ' the progress text. The full value, stored in
                                ' RefreshedPresentationIndicatorName, is what names the saved
                                ' file.
                                Dim str As String() = DICommon.SplitString(item.Value, "_{#}_")
                                RefreshCount += 1
                                ProgressControl.Row2.Text = Me.Generating & "   " & RefreshCount.ToString & " \ " & TotalRefreshCount.ToString
                                ProgressControl.Row3.Text = str(0) & " - " & str(1) & " - " & str(2)
                                ProgressControl.Row4.Text = String.Empty
                                Me.IndicatorNId = item.Key.ToString
                                Me.cmbIUS.Text = str(0)
                                Me.cmbIUS.Value = Convert.ToInt32(item.Key)
                                Me.RefreshedPresentationIndicatorName = item.Value
                                Application.DoEvents()
                                IUSrefreshedPresentationPath = RefreshPresentation(0, msFldrTemp, item.Value.ToString)
                                Try
                                    Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                                    If goUserPreference.General.ShowExcel AndAlso goExcel.ExcelApp.Workbooks.Count > 0 Then
                                        goExcel.ExcelApp.Workbooks.Close()
                                    End If
                                Catch ex As Exception

                                Finally
                                    Thread.CurrentThread.CurrentCulture = culture
                                End Try
                                ProgressControl.SetProgressBarValue((RefreshCount / TotalRefreshCount) * 100)
                            Catch ex As Exception

                            End Try

                        Next

                    Else
                        ' Single area refresh: AreaNId is read again from the combo and cleared
                        ' afterwards, so a later save does not reuse it.
                        If Me.cmbArea.Enabled AndAlso Not String.IsNullOrEmpty(Me.AreaNId) Then
                            ProgressControl.Row2.Text = Me.Generating & "   1 / 1"
                            ProgressControl.Row3.Text = Me.cmbArea.Text
                            Me.RefreshedPresentationIndicatorName = String.Empty
                            Me.AreaNId = Me.cmbArea.SelectedValue.ToString
                            ArearefreshedPresentationPath = RefreshPresentation(0, msFldrTemp, Me.cmbArea.Text)
                            Me.AreaNId = String.Empty
                        ElseIf (Me.cmbIUS.Enabled = True) Then

                            ' Single IUS refresh: the name is rebuilt from the selected row's
                            ' indicator, unit and subgroup cells, and area naming is switched off.
                            ProgressControl.Row2.Text = Me.Generating & "   1 / 1"
                            ProgressControl.Row3.Text = Me.cmbIUS.SelectedRow.Cells.Item(1).Text & " - " & Me.cmbIUS.SelectedRow.Cells.Item(2).Text & " - " & Me.cmbIUS.SelectedRow.Cells.Item(3).Text

                            Me.RefreshedPresentationAreaName = String.Empty
                            Me.RefreshedPresentationIndicatorName = Me.cmbIUS.SelectedRow.Cells.Item(1).Text & "_{#}_" & _
                                                        Me.cmbIUS.SelectedRow.Cells.Item(2).Text & "_{#}_" & _
                                                        Me.cmbIUS.SelectedRow.Cells.Item(3).Text
                            IUSrefreshedPresentationPath = RefreshPresentation(0, msFldrTemp, Me.cmbIUS.Text)
                        Else
                            ' Neither combo is usable: both names are cleared and the file is
                            ' refreshed with its stored area and indicator, so only the period and
                            ' MRD choices change.
                            ProgressControl.Row2.Text = Me.Generating & "   1 / 1"
                            If (Me.cmbIUS.Enabled = True) Then
                                ProgressControl.Row3.Text = Me.cmbIUS.SelectedRow.Cells.Item(1).Text & " - " & Me.cmbIUS.SelectedRow.Cells.Item(2).Text & " - " & Me.cmbIUS.SelectedRow.Cells.Item(3).Text
                            ElseIf Me.cmbArea.Enabled = True Then
                                ProgressControl.Row3.Text = Me.cmbArea.Text
                            End If

                            Me.RefreshedPresentationAreaName = String.Empty
                            Me.RefreshedPresentationIndicatorName = String.Empty
                            IUSrefreshedPresentationPath = RefreshPresentation(0, msFldrTemp, Me.cmbIUS.Text)
                        End If
                    End If
                End If

            Case [Global].ReplicateType.Report
                ' Reports do their own copying, naming and saving.
                RefreshReportThumbnail(_FilePath)

        End Select

        ProgressControl.HideProgressbar()
        ProgressControl.Hide()
    End Sub

    ''' <summary>
    ''' Runs only when Excel is off and no .jpg with the presentation's base name sits beside it,
    ''' and then only for tables. It reads the used-range size of moSpreadSheet's first sheet under
    ''' its lock.
    ''' </summary>
    Private Sub CreateThumbnail(ByVal presentationPath As String)

        'Check the ShowExcelSetting and the thumbnail exists or not
        If goUserPreference.General.ShowExcel OrElse _
                  File.Exists(Path.Combine(System.IO.Path.GetDirectoryName(presentationPath), System.IO.Path.GetFileNameWithoutExtension(presentationPath) & THUMBNAIL_EXTENSION)) Then Exit Sub

        Dim ImageThumnail As Image
        Dim ImageThumbnail As Image
        'For Report required Raw Image to Write File and Spreadsheegear object to Refer Image
        Dim sgRange As IRange

        Dim iImageHeight As Integer
        Dim iImageWidth As Integer

        If DI_LibBAL.UI.Presentations.Presentation.GetPresentationType(presentationPath) = Presentation.PresentationType.Table Then
            Dim abort As System.Drawing.Image.GetThumbnailImageAbort
            Dim ThumnailClass As ScreenCapture
            Dim IntPtr As IntPtr

            iImageHeight = 0
            iImageWidth = 0
            ThumnailClass = New ScreenCapture

            moSpreadSheet.GetLock()
            Dim WorkBook As IWorkbook = moSpreadSheet.ActiveWorkbook
            Dim workSheet As IWorksheet = WorkBook.Worksheets(0)
            sgRange = workSheet.UsedRange()

            'Right Now Taking Used Range 
            iImageWidth = CType(sgRange.Width, Int32)
            iImageHeight = CType(sgRange.Height, Int32)
            moSpreadSheet.ReleaseLock()
            ' image width 75
            ImageThumbnail = ImageThumnail.GetThumbnailImage(75, 75, abort, IntPtr)
            ImageThumbnail.Save(
                    Path.Combine(
                    System.IO.Path.GetDirectoryName(presentationPath), _
                    System.IO.Path.GetFileNameWithoutExtension(presentationPath) & _
                     THUMBNAIL_EXTENSION))

        End If

    End Sub


    ''' <summary>
    ''' Loads all captions before anything is filled. The AREA, SELECT_AREA, FIRSTYEAR and LASTEYEAR
    ''' strings become the combos' pseudo rows, and GENERATING starts each progress line.
    ''' </summary>
    Private Sub ApplyLanguageSettings()

        LanguageString.AREA = DI_LibBAL.Utility.DILanguage.GetLanguageString("AREA")
        LanguageString.SELECT_AREA = DI_LibBAL.Utility.DILanguage.GetLanguageString("MSG_28")
        LanguageString.FIRSTYEAR = DI_LibBAL.Utility.DILanguage.GetLanguageString("FIRSTYEAR")
        LanguageString.LASTEYEAR = DI_LibBAL.Utility.DILanguage.GetLanguageString("LASTEYEAR")
        LanguageString.GRAPH = DI_LibBAL.Utility.DILanguage.GetLanguageString("GRAPH")
        LanguageString.INDICATOR = DI_LibBAL.Utility.DILanguage.GetLanguageString("INDICATOR")
        LanguageString.UNIT = DI_LibBAL.Utility.DILanguage.GetLanguageString("UNIT")
        LanguageString.SUBGROUP = DI_LibBAL.Utility.DILanguage.GetLanguageString("SUBGROUP")

        Me.lblArea.Text = DI_LibBAL.Utility.DILanguage.GetLanguageString("AREA")
        Me.lblTimePeriod.Text = DI_LibBAL.Utility.DILanguage.GetLanguageString("TIMEPERIOD")
        Me.lblIndicator.Text = DI_LibBAL.Utility.DILanguage.GetLanguageString("INDICATOR")
        Me.chkPreserveLegends.Text = DI_LibBAL.Utility.DILanguage.GetLanguageString("PRESERVE_LEGEND")


        Generating = DI_LibBAL.Utility.DILanguage.GetLanguageString("GENERATING")
        'Added functionality to mark most recent.

        Me.chkMRD.Text = DI_LibBAL.Utility.DILanguage.GetLanguageString("MOSTRECENT")

        Dim objTooltip As New ToolTip
        With objTooltip
            .SetToolTip(Me.btnSave, DI_LibBAL.Utility.DILanguage.GetLanguageString("SAVE"))
            .SetToolTip(Me.btnSaveAs, DI_LibBAL.Utility.DILanguage.GetLanguageString("SAVEAS"))
            .SetToolTip(Me.btnCancel, DI_LibBAL.Utility.DILanguage.GetLanguageString("CANCEL"))
            .SetToolTip(Me.btnAreaAdvanced, DI_LibBAL.Utility.DILanguage.GetLanguageString("GAL_ADV"))
            .SetToolTip(Me.btnIndicatorAdvanced, DI_LibBAL.Utility.DILanguage.GetLanguageString("GAL_ADV"))
        End With

    End Sub

    ''' <summary>
    ''' Adds each area from the dialog that the bound table lacks, with Area_Global 0, then rebinds
    ''' the combo. The previous selection is kept, except when IsSingleArea is True: then the first
    ''' entry is added if needed and selected, and the loop stops. The combo is unbound while rows
    ''' are added; if no table was bound, the first Select raises and the catch leaves the combo
    ''' unbound.
    ''' </summary>
    Private Sub UpdateAreaCombo(ByVal newAreas As Dictionary(Of Integer, String), ByVal IsSingleArea As Boolean)

        Try

            If Not newAreas Is Nothing AndAlso newAreas.Count > 0 Then
                Dim dt As DataTable = CType(Me.cmbArea.DataSource, DataTable)

                Dim dr As DataRow() = New DataRow(0) {}
                Dim index As Integer = 0
                Dim selected As Integer = Convert.ToInt32(Me.cmbArea.SelectedValue)
                Me.cmbArea.DataSource = Nothing

                For Each item As KeyValuePair(Of Integer, String) In newAreas
                    dr = dt.Select("Area_NId = " & item.Key.ToString)
                    If dr.Length = 0 Then
                        Dim drow As DataRow = dt.NewRow
                        drow("Area_NId") = item.Key
                        drow("Area_Name") = item.Value
                        drow("Area_Global") = 0
                        dt.Rows.Add(drow)
                        dt.AcceptChanges()
                    End If
                    If IsSingleArea Then
                        selected = Convert.ToInt32(item.Key)
                        Exit For
                    End If

                Next
                Me.cmbArea.DisplayMember = "Area_Name"
                Me.cmbArea.ValueMember = "Area_NId"
                Me.cmbArea.DataSource = dt
                Me.cmbArea.SelectedValue = selected
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Adds each indicator in the form's SelectedIndicator field that the bound table lacks,
    ''' splitting its value into indicator, unit and subgroup, then rebinds and restores the
    ''' selection. The current row is saved as id_{#}_indicator_{#}_unit_{#}_subgroup from cells 0
    ''' to 3, so the id and text can be put back after rebinding.
    ''' </summary>
    Private Sub UpdateIndicatorCombo(ByVal SelectedIndicator As Dictionary(Of Integer, String))

        Try

            If Not IsNothing(Me.SelectedIndicator) AndAlso (Me.SelectedIndicator.Count > 0) Then
                Dim dt As DataTable = CType(Me.cmbIUS.DataSource, DataTable)

                Dim SelectedIndicatorArray As String()
                Dim dr As DataRow() = New DataRow(0) {}
                Dim index As Integer = 0
                Dim selected As String = Me.cmbIUS.SelectedRow.Cells(0).Text & "_{#}_" & _
                                         Me.cmbIUS.SelectedRow.Cells(1).Text & "_{#}_" & _
                                         Me.cmbIUS.SelectedRow.Cells(2).Text & "_{#}_" & _
                                         Me.cmbIUS.SelectedRow.Cells(3).Text
                Me.cmbIUS.DataSource = Nothing

                For Each item As KeyValuePair(Of Integer, String) In Me.SelectedIndicator
                    dr = dt.Select("IUSNId = " & item.Key.ToString)
                    If dr.Length = 0 Then
                        SelectedIndicatorArray = DICommon.SplitString(item.Value, "_{#}_")
                        Dim drow As DataRow = dt.NewRow
                        drow("IUSNId") = item.Key
                        drow("Indicator_Name") = SelectedIndicatorArray(0)
                        drow("Unit_Name") = SelectedIndicatorArray(1)
                        drow("Subgroup_Val") = SelectedIndicatorArray(2)
                        dt.Rows.Add(drow)
                        dt.AcceptChanges()
                    End If

                Next

                dt.Columns("Indicator_Name").Caption = LanguageString.INDICATOR
                dt.Columns("Unit_Name").Caption = LanguageString.UNIT
                dt.Columns("Subgroup_Val").Caption = LanguageString.SUBGROUP

                Me.cmbIUS.MaxDropDownItems = dt.Rows.Count + 1

                Me.cmbIUS.ValueMember = "IUSNId"
                Me.cmbIUS.DisplayMember = "Indicator_Name"
                Me.cmbIUS.DataSource = dt
                ' Part 0 of the saved value is the id, and part 1 is the indicator text.
                SelectedIndicatorArray = DICommon.SplitString(selected, "_{#}_")
                IndicatorNId = SelectedIndicatorArray(0)
                Me.cmbIUS.Text = SelectedIndicatorArray(1)
                Me.cmbIUS.Value = CType(SelectedIndicatorArray(0), Integer)
                Me.cmbIUS.Rows.Band.Columns("IUSNId").Hidden = True
                Me.cmbIUS.Rows.Band.Columns("Indicator_Name").Width = 300
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Checked is True for both the Checked and Indeterminate states.
    ''' </summary>
    Private Sub chkMRD_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMRD.CheckedChanged
        Me.MostRecentData = Me.chkMRD.Checked
    End Sub

    ''' <summary>
    ''' Refreshes, then always closes the form, which runs the FormClosing cleanup. For a gallery
    ''' file the source is FilePath. A COM error shows the object-in-use message; any other error is
    ''' swallowed.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            If Me._RefreshFileType = ReplicateType.Gallery Then
                Me.SelectedPresentationPath = Me._FilePath
            End If
            Me.Save()
        Catch comException As System.Runtime.InteropServices.COMException
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.OBJECT_IN_USE, UC.DI_UCMessageBoxControl.Msg_IconType.Info, UC.DI_UCMessageBoxControl.Msg_ButtonType.Information)
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps AreaNId in step with the user's choice, unless a rebind is under way.
    ''' </summary>
    Private Sub cmbArea_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbArea.SelectedIndexChanged
        If Not SupressComboSelectedIndexChangeEvent Then
            Me.AreaNId = Me.cmbArea.SelectedValue.ToString
        End If
    End Sub

    ''' <summary>
    ''' Opens the area dialog with this form's connection and file, then takes its chosen areas and
    ''' adds them to the combo. If any were chosen, it saves as Advance, which ends the form. The
    ''' combo's text is kept as the area name to replace in output names, and combo events stay
    ''' suppressed for the whole exchange.
    ''' </summary>
    Private Sub btnAreaAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAreaAdvanced.Click
        SupressComboSelectedIndexChangeEvent = True
        SelectedArea = New Dictionary(Of Integer, String)
        RefreshedPresentationAreaName = cmbArea.Text
        Dim objGalleryAreaRefresh As New frmGalleryAreaRefresh
        objGalleryAreaRefresh.DbConnection = _DbConnection
        objGalleryAreaRefresh.DbQuery = _DbQuery
        objGalleryAreaRefresh.FileNameWithPath = _FilePath
        objGalleryAreaRefresh.PresentationType = _RefreshFileType

        objGalleryAreaRefresh.ShowDialog()

        Me.Refresh()

        SelectedArea = objGalleryAreaRefresh.SelectedArea
        UpdateAreaCombo(SelectedArea, False)
        SupressComboSelectedIndexChangeEvent = False
        If SelectedArea.Count > 0 Then
            PresentationSaveCall = SaveFrom.Advance
            btnSave_Click(Nothing, Nothing)
        End If

        objGalleryAreaRefresh.Dispose()
        objGalleryAreaRefresh = Nothing
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Indicator version of btnAreaAdvanced_Click: the chosen indicators go to SelectedIndicator
    ''' and, if there are any, an Advance save runs.
    ''' </summary>
    Private Sub btnIndicatorAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIndicatorAdvanced.Click
        SupressComboSelectedIndexChangeEvent = True
        SelectedIndicator = New Dictionary(Of Integer, String)
        RefreshedPresentationIndicatorName = cmbIUS.Text

        Dim objGalleryIndicatorRefresh As New frmGalleryIndicatorRefresh

        objGalleryIndicatorRefresh.DbConnection = _DbConnection
        objGalleryIndicatorRefresh.DbQuery = _DbQuery
        objGalleryIndicatorRefresh.FileNameWithPath = _FilePath
        objGalleryIndicatorRefresh.PresentationType = _RefreshFileType

        objGalleryIndicatorRefresh.ShowDialog()

        Me.Refresh()

        SelectedIndicator = objGalleryIndicatorRefresh.SelectedIndicator
        UpdateIndicatorCombo(SelectedArea)
        SupressComboSelectedIndexChangeEvent = False
        If SelectedIndicator.Count > 0 Then
            PresentationSaveCall = SaveFrom.Advance
            btnSave_Click(Nothing, Nothing)
        End If
        objGalleryIndicatorRefresh.Dispose()
        objGalleryIndicatorRefresh = Nothing
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Proposes a name from the current choices, lets the user pick a target, copies FilePath
    ''' there, points FilePath at the copy and runs the normal save, which refreshes the copy. With
    ''' both combos on, the proposed name combines area, years, and IUS with subgroup, for example
    ''' East - Literacy rate  Total when no years are chosen. Otherwise it is the area alone, the
    ''' IUS with subgroup, or the source's own name. Errors are swallowed.
    ''' </summary>
    Private Sub btnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        Try

            PresentationSaveCall = SaveFrom.SaveAs

            Dim presentationType As Presentation.PresentationType = Presentation.GetPresentationType(Me._FilePath)
            Dim ReportFileName As String = String.Empty
            Dim SaveAsFolderPath As String = String.Empty

            If RefreshFileType = ReplicateType.Report Then
                dlgSaveAs.InitialDirectory = System.IO.Path.GetDirectoryName(Me._FilePath)
                If Me.cmbArea.Enabled AndAlso Me.cmbIUS.Enabled Then
                    If cmbYearFrom.SelectedIndex > 0 Then
                        ReportFileName = DI_LibBAL.Utility.DICommon.GetValidFileName(cmbArea.Text & " " & Me.cmbYearFrom.Text & " - " & Me.cmbYearTo.Text & " " & cmbIUS.Text & "  " & Me.cmbIUS.SelectedRow.Cells.Item(3).Text)
                    Else
                        ReportFileName = DI_LibBAL.Utility.DICommon.GetValidFileName(cmbArea.Text & " - " & cmbIUS.Text & "  " & Me.cmbIUS.SelectedRow.Cells.Item(3).Text)
                    End If
                ElseIf Me.cmbArea.Enabled AndAlso Not String.IsNullOrEmpty(Me.AreaNId) Then
                    ReportFileName = DI_LibBAL.Utility.DICommon.GetValidFileName(cmbArea.Text)
                ElseIf (Me.cmbIUS.Enabled = True) Then
                    ReportFileName = DI_LibBAL.Utility.DICommon.GetValidFileName(cmbIUS.Text & " - " & Me.cmbIUS.SelectedRow.Cells.Item(3).Text)
                Else
                    ReportFileName = DI_LibBAL.Utility.DICommon.GetValidFileName(System.IO.Path.GetFileNameWithoutExtension(Me._FilePath))
                End If
                dlgSaveAs.DefaultExt = ".xls"
                dlgSaveAs.Filter = "Microsoft Excel(*.xls)|*.xls"
            Else
                dlgSaveAs.InitialDirectory = System.IO.Path.GetDirectoryName(Me._FilePath)
                If Me.cmbArea.Enabled AndAlso Me.cmbIUS.Enabled Then

                    If cmbYearFrom.SelectedIndex > 0 Then
                        ReportFileName = DI_LibBAL.Utility.DICommon.GetValidFileName(cmbArea.Text & " " & Me.cmbYearFrom.Text & " - " & Me.cmbYearTo.Text & " " & cmbIUS.Text & "  " & Me.cmbIUS.SelectedRow.Cells.Item(3).Text)
                    Else
                        ReportFileName = DI_LibBAL.Utility.DICommon.GetValidFileName(cmbArea.Text & " - " & cmbIUS.Text & "  " & Me.cmbIUS.SelectedRow.Cells.Item(3).Text)
                    End If
                ElseIf Me.cmbArea.Enabled AndAlso Not String.IsNullOrEmpty(Me.AreaNId) Then
                    ReportFileName = DI_LibBAL.Utility.DICommon.GetValidFileName(cmbArea.Text)
                ElseIf (Me.cmbIUS.Enabled = True) Then
                    ReportFileName = DI_LibBAL.Utility.DICommon.GetValidFileName(cmbIUS.Text & " - " & Me.cmbIUS.SelectedRow.Cells.Item(3).Text)
                Else
                    ReportFileName = DI_LibBAL.Utility.DICommon.GetValidFileName(System.IO.Path.GetFileNameWithoutExtension(Me._FilePath))
                End If
                dlgSaveAs.DefaultExt = ".xls"
                dlgSaveAs.Filter = "Microsoft Excel(*.xls)|*.xls"
            End If
            dlgSaveAs.FileName = DI_LibBAL.Utility.DICommon.GetValidFileName(ReportFileName)

            If dlgSaveAs.ShowDialog() = DialogResult.OK Then
                Me.Refresh()

                ' A gallery file must keep its type in the name. For example, Results.xls chosen
                ' for a graph becomes Results - Graph.xls when the chosen name is not classed as a
                ' graph.
                If RefreshFileType = ReplicateType.Gallery Then
                    Select Case presentationType
                        Case Presentation.PresentationType.Table

                            If Not Presentation.GetPresentationType(dlgSaveAs.FileName) = Presentation.PresentationType.Table Then
                                dlgSaveAs.FileName = Path.Combine(Path.GetDirectoryName(dlgSaveAs.FileName), Path.GetFileNameWithoutExtension(dlgSaveAs.FileName) & " - Table" & Path.GetExtension(dlgSaveAs.FileName))
                            End If
                        Case Presentation.PresentationType.Graph

                            If Not Presentation.GetPresentationType(dlgSaveAs.FileName) = Presentation.PresentationType.Graph Then
                                dlgSaveAs.FileName = Path.Combine(Path.GetDirectoryName(dlgSaveAs.FileName), Path.GetFileNameWithoutExtension(dlgSaveAs.FileName) & " - Graph" & Path.GetExtension(dlgSaveAs.FileName))
                            End If

                        Case Presentation.PresentationType.Map

                            If Not Presentation.GetPresentationType(dlgSaveAs.FileName) = Presentation.PresentationType.Map Then
                                dlgSaveAs.FileName = Path.Combine(Path.GetDirectoryName(dlgSaveAs.FileName), Path.GetFileNameWithoutExtension(dlgSaveAs.FileName) & " - Map" & Path.GetExtension(dlgSaveAs.FileName))
                            End If
                    End Select
                End If

                SaveAsFolderPath = Path.Combine(Path.GetDirectoryName(dlgSaveAs.FileName), DICommon.GetValidFileName(Path.GetFileName(dlgSaveAs.FileName)))

                ' An existing file at the target is overwritten.
                System.IO.File.Copy(Me._FilePath, SaveAsFolderPath, True)

                Me._OutputFolderPath = System.IO.Path.GetDirectoryName(dlgSaveAs.FileName)
                ' From here on FilePath is the copy, so the save that btnSave_Click starts works
                ' on the new file.
                Me._FilePath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(dlgSaveAs.FileName), DI_LibBAL.Utility.DICommon.GetValidFileName(System.IO.Path.GetFileName(dlgSaveAs.FileName)))

                btnSave_Click(Nothing, Nothing)

            End If


        Catch ex As Exception

        End Try

    End Sub

End Class
