' Runs a four-step wizard dialog that collects a table report's layout: area levels, time periods,
' the source choice, and finally category, file name and description. On load it builds the
' area-level checkboxes and time-period lists from two database queries, restores an existing
' report's settings in edit and save-as modes, and reads report categories from the XML files in
' the reports folder. A step counter drives the tab pages, and user clicks on tab headers are
' cancelled, so only Back, Next and Finish change the page. Finish validates the file name and
' time range, copies control state into ReportInfo and closes with OK, so callers read ReportInfo
' after the dialog returns. Suppression flags keep the checkbox handlers from reacting while code
' sets values.
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Public Class frmReportLayout
    Implements GaltaRio.Lib.DI_LibBAL.Utility.ILanguage

#Region " Declarations & Properties "
    ''' <summary>
    ''' One-based wizard step, held between 1 and 4 by ChangeStep; step N is shown as tab index N -
    ''' 1.
    ''' </summary>
    Private CurrentStep As Integer = 1
    ''' <summary>
    ''' Read by tcReportLayout_Selecting to cancel tab changes. It is lowered only around code that
    ''' sets SelectedIndex itself, so header clicks are refused.
    ''' </summary>
    Private CancelTabSelection As Boolean = True
    ''' <summary>
    ''' Raised during the restore in SetControls so that selecting the saved primary level does not
    ''' auto-check secondary levels.
    ''' </summary>
    Private SuppressAreaSelectedIndexChanged As Boolean = False
    ''' <summary>
    ''' Raised during the restore in SetControls so that the two checkbox handlers do not rewrite
    ''' the saved choices while they are being loaded.
    ''' </summary>
    Private SuppressAreaCheckedChanged As Boolean = False
    ''' <summary>
    ''' True only while cboAreaPrimaryLevel_SelectedIndexChanged checks a secondary box. It tells
    ''' chkSecondary_CheckedChanged to also check the levels whose tags sort below it.
    ''' </summary>
    Private SelectParent As Boolean = False
    ''' <summary>
    ''' Dynamic checkbox names are a prefix followed by the area level number, for example
    ''' chkSecondary3 and chkViewData3. The handlers find a level's paired box by building this
    ''' name.
    ''' </summary>
    Private Const SecondaryLevelCheckboxPrefix As String = "chkSecondary"
    Private Const ViewDataCheckboxPrefix As String = "chkViewData"

    ''' <summary>
    ''' Handed to the format dialog in btnFormat_Click. The form does not read it anywhere else.
    ''' </summary>
    Private _TablePresentation As TablePresentation
    Public WriteOnly Property TablePresentation() As TablePresentation
        Set(ByVal value As TablePresentation)
            _TablePresentation = value
        End Set
    End Property


    ''' <summary>
    ''' Serves as both input and output. SetControls restores from it, and SetReportInfo writes the
    ''' user's choices back into this same object.
    ''' </summary>
    Private _ReportInfo As New TableReportInfo
    Public Property ReportInfo() As TableReportInfo
        Get
            Return _ReportInfo
        End Get
        Set(ByVal value As TableReportInfo)
            _ReportInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the form loads, because Load, SetControls, ChangeStep and SetReportInfo
    ''' all branch on it.
    ''' </summary>
    Private _ReportMode As Mode = Mode.NewReport
    Public Property ReportMode() As Mode
        Get
            Return _ReportMode
        End Get
        Set(ByVal value As Mode)
            _ReportMode = value
        End Set
    End Property


    ''' <summary>
    ''' Starts from goDIConnection. Assign a different connection before the form loads to query
    ''' another database.
    ''' </summary>
    Private _DBConnection As DIConnection = goDIConnection
    Public WriteOnly Property DBConnection() As DIConnection
        Set(ByVal value As DIConnection)
            _DBConnection = value
        End Set
    End Property


    Private _DBQueries As DIQueries = goDIQueries
    Public WriteOnly Property DBQuery() As DIQueries
        Set(ByVal value As DIQueries)
            _DBQueries = value
        End Set
    End Property
#End Region

#Region " Enumerations "
    ''' <summary>
    ''' NewReport and EditReport walk all four pages. SaveAsReport shows only the Save page, and
    ''' SetReportInfo then updates only the file name, category and description.
    ''' </summary>
    Enum Mode
        NewReport
        EditReport
        SaveAsReport
    End Enum

#End Region

#Region " Constructor "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' This allows a form to set itself as a RTL Form
        Me.Mirrored = DILanguage.IsRTL

    End Sub

#End Region

#Region " Methods "
    ''' <summary>
    ''' Moves the counter one step, clamped to 1..4, then resets the buttons and shows tpSave only
    ''' on step 4. Example: at step 3, Next moves to step 4, appends tpSave, disables Next and
    ''' enables Finish. Back at step 1 stays at 1 and only reapplies step 1's state, which is how
    ''' Load initialises the wizard.
    ''' </summary>
    Private Sub ChangeStep(ByVal Back As Boolean)
        If Back Then
            If CurrentStep > 1 Then
                CurrentStep -= 1
            End If
        Else
            If CurrentStep < 4 Then
                CurrentStep += 1
            End If
        End If

        btnBack.Enabled = True
        btnNext.Enabled = True
        btnFinish.Enabled = False

        Select Case CurrentStep
            Case 1
                ' On steps 1 to 3 the Save tab is taken out so it cannot appear early. Adding it
                ' at step 4 appends it after the other three pages, at index 3, which matches
                ' CurrentStep - 1.
                If tcReportLayout.TabPages.Contains(tpSave) Then
                    tcReportLayout.TabPages.Remove(tpSave)
                End If

                btnBack.Enabled = False
            Case 2
                If tcReportLayout.TabPages.Contains(tpSave) Then
                    tcReportLayout.TabPages.Remove(tpSave)
                End If

            Case 3
                If tcReportLayout.TabPages.Contains(tpSave) Then
                    tcReportLayout.TabPages.Remove(tpSave)
                End If

            Case 4
                If Not tcReportLayout.TabPages.Contains(tpSave) Then
                    tcReportLayout.TabPages.Add(tpSave)
                End If

                ' In save-as mode the other pages were removed on load, so there is nothing to go
                ' back to.
                If _ReportMode = Mode.SaveAsReport Then
                    btnBack.Enabled = False
                End If

                btnNext.Enabled = False
                btnFinish.Enabled = True
        End Select

        ' Lowering the flag only around this assignment lets the Selecting handler accept this
        ' change while still refusing clicks.
        CancelTabSelection = False
        tcReportLayout.SelectedIndex = CurrentStep - 1
        CancelTabSelection = True
    End Sub

    ''' <summary>
    ''' Fills the category combo with the distinct, non-empty ReportCategory values of the report
    ''' files in the reports folder. Files that load as Nothing are skipped. Any exception ends the
    ''' scan silently, and the combo keeps whatever was added before it.
    ''' </summary>
    Private Sub AddCategories()
        Try
            cboCategory.Items.Clear()
            Dim Info() As System.IO.FileInfo = (New DirectoryInfo(gsFldrReports)).GetFiles("*.xml")
            Dim tpres As TablePresentation
            For i As Integer = 0 To Info.Length - 1
                ' A three-letter extension pattern in GetFiles also matches longer extensions that
                ' begin with it, so the exact extension is checked again here, ignoring case.
                If Path.GetExtension(Info(i).FullName).ToLower = ".xml".ToLower Then
                    tpres = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.TablePresentation.Load(Info(i).FullName)
                    If Not IsNothing(tpres) AndAlso Not String.IsNullOrEmpty(tpres.TableReport.ReportCategory) Then
                        ' Items.Contains keeps each category once; categories appear in the order
                        ' their files are listed.
                        If Not cboCategory.Items.Contains(tpres.TableReport.ReportCategory) Then
                            cboCategory.Items.Add(tpres.TableReport.ReportCategory)
                        End If
                    End If
                    tpres = Nothing
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds one row of checkboxes per area level and binds the primary-level combo to the same
    ''' table. It then fills the time-period lists. In edit and save-as modes it restores the saved
    ''' choices with the suppression flags raised; in new mode it only sets defaults. It must run
    ''' before ApplyLanguageSettings, which loops over the checkboxes created here.
    ''' </summary>
    Private Sub SetControls()
        If IsNothing(_ReportInfo) Then _ReportInfo = New TableReportInfo
        ' The same table feeds both the checkbox rows and the primary combo, so the level names
        ' rewritten below appear in both places.
        Dim dt As DataTable = _DBConnection.ExecuteDataTable(_DBQueries.Area.GetAreaLevel(-1, String.Empty))

        ' Both the restore loop and SetReportInfo call Contains and Item on LevelFormat, so it has
        ' to exist.
        If IsNothing(_ReportInfo.LevelFormat) Then _ReportInfo.LevelFormat = New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.AreaLevelFormats

        Me.pnlAreaLevel.Controls.Clear()
        Me.pnlAreaLevel.AutoScroll = True
        Dim currentControlY As Integer = 3
        Dim checkBoxLeft As Integer = lblAreaPrimary.Left + lblAreaPrimary.Width / 2 - 10
        Dim validControlHeight = Me.pnlAreaLevel.Height
        Dim boxwidth As Integer = 270
        For Each dr As DataRow In dt.Rows

            ' Prefixes each level name with its level number, zero-padded to two digits. For
            ' example, level 3 with name Name becomes "L03 - Name", and level 12 becomes "L12 -
            ' Name".
            If dr("Area_Level") <= 9 Then
                dr("Area_Level_Name") = "L0" & dr("Area_Level").ToString & " - " & dr("Area_Level_Name")
            Else
                dr("Area_Level_Name") = "L" & dr("Area_Level").ToString & " - " & dr("Area_Level_Name")
            End If

            ' Each level gets a wide secondary box under the include-data heading and a narrow
            ' view-data box on the same row. Both are tagged with the level number as text.
            Dim SecondaryCkb As New System.Windows.Forms.CheckBox
            SecondaryCkb.Name = SecondaryLevelCheckboxPrefix & dr("Area_Level")
            SecondaryCkb.Left = lblAreaSecondary.Left
            SecondaryCkb.Top = currentControlY
            SecondaryCkb.Width = 260
            SecondaryCkb.Text = dr("Area_Level_Name")
            SecondaryCkb.Tag = dr("Area_Level").ToString
            AddHandler SecondaryCkb.CheckedChanged, AddressOf Me.chkSecondary_CheckedChanged

            Dim ShowCkb As New System.Windows.Forms.CheckBox
            ShowCkb.Name = ViewDataCheckboxPrefix & dr("Area_Level")
            ShowCkb.Width = 24
            ' Centres the 24-pixel box under its heading: the heading's left edge plus half its
            ' width, minus 12.
            ShowCkb.Left = lblAreaLevelShowData.Left + lblAreaLevelShowData.Width / 2 - ShowCkb.Width / 2
            ShowCkb.Top = currentControlY
            ShowCkb.Tag = dr("Area_Level").ToString
            AddHandler ShowCkb.CheckedChanged, AddressOf Me.chkViewData_CheckedChanged

            Me.pnlAreaLevel.Controls.Add(SecondaryCkb)
            Me.pnlAreaLevel.Controls.Add(ShowCkb)

            ' The next row starts 4 pixels below this one. AutoScroll on the panel lets rows
            ' beyond its height scroll into view.
            currentControlY += SecondaryCkb.Height + 4

        Next

        cboAreaPrimaryLevel.Items.Clear()
        cboAreaPrimaryLevel.DisplayMember = "Area_Level_Name"
        cboAreaPrimaryLevel.ValueMember = "Area_Level"
        ' DisplayMember and ValueMember are set before DataSource, so the combo shows the prefixed
        ' names and SelectedValue returns the level number.
        cboAreaPrimaryLevel.DataSource = dt

        Dim dtTimePeriod As DataTable = _DBConnection.ExecuteDataTable(_DBQueries.Timeperiod.GetTimePeriod(-1, String.Empty, "TimePeriod DESC"))

        cboTimePeriodFrom.Items.Clear()
        cboTimePeriodTo.Items.Clear()
        lstTimePeriodExclude.Items.Clear()
        ' "Most recent" sits at index 0 of the To combo. Both the restore and SetReportInfo treat
        ' index 0 as IsToMRD, so it must stay first.
        cboTimePeriodTo.Items.Add(DILanguage.GetLanguageString("MOSTRECENT"))
        Dim objTimeList As New List(Of String)
        Dim TimePeoroad() As String
        For Each dr As DataRow In dtTimePeriod.Rows
            ' Splits each time period on hyphens and lists each piece once. For example, rows
            ' "2005-2006" and then "2006" give the list 2005, 2006.
            TimePeoroad = dr("TimePeriod").ToString.Split("-".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
            For item As Integer = 0 To TimePeoroad.Length - 1
                If Not objTimeList.Contains(TimePeoroad(item)) Then
                    objTimeList.Add(TimePeoroad(item))
                End If
            Next
        Next
        ' Insert(0) reverses the list for the From combo, while the To combo and the exclude list
        ' keep list order. A list of 2006, 2005 shows From as 2005, 2006 and To as Most recent,
        ' 2006, 2005.
        For i As Integer = 0 To objTimeList.Count - 1
            cboTimePeriodFrom.Items.Insert(0, objTimeList(i))
            cboTimePeriodTo.Items.Add(objTimeList(i))
            lstTimePeriodExclude.Items.Add(objTimeList(i))
        Next
        If _ReportMode = Mode.EditReport Or _ReportMode = Mode.SaveAsReport Then
            ' Edit Mode so show the report's settings

            SuppressAreaCheckedChanged = True
            SuppressAreaSelectedIndexChanged = True

            ' The saved primary level is selected only if it still exists in the level table;
            ' otherwise the combo keeps its bound default.
            If Not String.IsNullOrEmpty(_ReportInfo.AreaSelection.PrimaryAreaLevel) Then
                If dt.Select("Area_Level = " & _ReportInfo.AreaSelection.PrimaryAreaLevel).Length > 0 Then
                    cboAreaPrimaryLevel.SelectedValue = CInt(_ReportInfo.AreaSelection.PrimaryAreaLevel)
                End If
            End If

            ' SecondryAreaLevels holds comma-separated level numbers such as "1,3". Each secondary
            ' box is cleared and then checked if its text tag matches one of the parsed numbers.
            Dim SecondaryAreas() As String = _ReportInfo.AreaSelection.SecondryAreaLevels.Split(",".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
            For Each ctrl As System.Windows.Forms.Control In Me.pnlAreaLevel.Controls
                If ctrl.Name.StartsWith(SecondaryLevelCheckboxPrefix) Then
                    DirectCast(ctrl, System.Windows.Forms.CheckBox).Checked = False
                    For Each AreaLevel As String In SecondaryAreas
                        If DirectCast(ctrl, System.Windows.Forms.CheckBox).Tag = CInt(AreaLevel) Then
                            DirectCast(ctrl, System.Windows.Forms.CheckBox).Checked = True
                            Exit For
                        End If
                    Next
                ElseIf ctrl.Name.StartsWith(ViewDataCheckboxPrefix) Then
                    DirectCast(ctrl, System.Windows.Forms.CheckBox).Checked = False
                    ' A view-data box takes its state from the LevelFormat entry keyed by its
                    ' level text. A level with no entry stays unchecked.
                    If _ReportInfo.LevelFormat.Contains(DirectCast(ctrl, System.Windows.Forms.CheckBox).Tag) Then
                        DirectCast(ctrl, System.Windows.Forms.CheckBox).Checked = _ReportInfo.LevelFormat.Item(DirectCast(ctrl, System.Windows.Forms.CheckBox).Tag.ToString).ShowDataValues
                    End If
                End If
            Next


            ' Only a saved true is applied; false leaves the checkbox in its designer state.
            If _ReportInfo.TimePeriodSelection.MRD Then
                chkTimePeriodMRD.Checked = True
            End If

            ' No separate flag is stored for the From/To option, so it is inferred from a
            ' non-empty FromTimePeriod.
            If Not String.IsNullOrEmpty(_ReportInfo.TimePeriodSelection.FromTimePeriod) Then
                chkTimePeriodFromTo.Checked = True
            End If

            If Not String.IsNullOrEmpty(_ReportInfo.TimePeriodSelection.FromTimePeriod) Then
                ' FindStringExact returns -1 when the saved period is no longer listed. That
                ' leaves the combo with no selection, and Finish rejects this while From/To is
                ' checked.
                cboTimePeriodFrom.SelectedIndex = cboTimePeriodFrom.FindStringExact(_ReportInfo.TimePeriodSelection.FromTimePeriod)

                If _ReportInfo.TimePeriodSelection.IsToMRD Then
                    cboTimePeriodTo.SelectedIndex = 0
                Else
                    cboTimePeriodTo.SelectedIndex = cboTimePeriodTo.FindStringExact(_ReportInfo.TimePeriodSelection.ToTimePeriod)
                End If
            End If

            If Not String.IsNullOrEmpty(_ReportInfo.TimePeriodSelection.ExcludeTimePeriods) Then
                ' Excluded periods are comma-separated. Any that no longer appear in the list are
                ' ignored.
                Dim ExcludedTimePeriods() As String = _ReportInfo.TimePeriodSelection.ExcludeTimePeriods.Split(",".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                For Each timeperiod As String In ExcludedTimePeriods
                    Dim ind As Integer = lstTimePeriodExclude.FindStringExact(timeperiod)
                    If Not ind = -1 Then
                        lstTimePeriodExclude.SetItemChecked(ind, True)
                    End If
                Next
            End If

            chkShowRecSources.Checked = _ReportInfo.SourceSelection.UseRecommendedSources
            cboCategory.Text = _ReportInfo.ReportCategory

            ' Edit mode shows the report's existing file name and locks it, and SetReportInfo
            ' leaves ReportFileName unchanged in this mode. Save-as clears the name so a new one
            ' must be typed.
            If _ReportMode = Mode.EditReport Then
                txtReportFileName.Text = _ReportInfo.ReportFileName
                txtReportFileName.Enabled = False
            ElseIf _ReportMode = Mode.SaveAsReport Then
                txtReportFileName.Text = ""
            End If

            ' Bare line-feed characters become Environment.NewLine so the text box shows the
            ' stored line breaks.
            Dim rtbtemp As String = _ReportInfo.ReportDescription.Replace(Convert.ToChar(10), Environment.NewLine)
            txtReportDescription.Text = rtbtemp

            ' The flags are lowered after the restore so later user changes run the handlers
            ' normally.
            SuppressAreaCheckedChanged = False
            SuppressAreaSelectedIndexChanged = False
        ElseIf _ReportMode = Mode.NewReport Then

            chkTimePeriodMRD.Checked = True
            chkShowRecSources.Checked = True

        End If

    End Sub

    ''' <summary>
    ''' When the language is right-to-left, mirrors the panels and tabs and sets RightToLeft on the
    ''' input controls, including the dynamic checkboxes. It then loads every caption and tooltip
    ''' from language keys and applies the common font. Load calls it after SetControls, because the
    ''' checkbox loop only sees boxes that already exist.
    ''' </summary>
    Private Sub ApplyLanguageSettings() Implements GaltaRio.Lib.DI_LibBAL.Utility.ILanguage.ApplyLanguageSettings
        If DILanguage.IsRTL Then

            pnlTop.Mirrored = True
            pnlNavigation.Mirrored = True

            pnlAreaLevel.Mirrored = True

            tcReportLayout.Mirrored = True

            tpArea.Mirrored = True
            tpTimePeriod.Mirrored = True
            tpSource.Mirrored = True
            tpSave.Mirrored = True

            cboAreaPrimaryLevel.RightToLeft = System.Windows.Forms.RightToLeft.Yes
            For Each ctrl As System.Windows.Forms.Control In Me.pnlAreaLevel.Controls
                If ctrl.Name.StartsWith(SecondaryLevelCheckboxPrefix) Or ctrl.Name.StartsWith(ViewDataCheckboxPrefix) Then
                    DirectCast(ctrl, System.Windows.Forms.CheckBox).RightToLeft = System.Windows.Forms.RightToLeft.Yes
                End If
            Next

            chkTimePeriodMRD.RightToLeft = System.Windows.Forms.RightToLeft.Yes
            chkTimePeriodFromTo.RightToLeft = System.Windows.Forms.RightToLeft.Yes

            cboTimePeriodFrom.RightToLeft = System.Windows.Forms.RightToLeft.Yes
            cboTimePeriodTo.RightToLeft = System.Windows.Forms.RightToLeft.Yes

            lstTimePeriodExclude.RightToLeft = System.Windows.Forms.RightToLeft.Yes

            chkShowRecSources.RightToLeft = System.Windows.Forms.RightToLeft.Yes

            cboCategory.RightToLeft = System.Windows.Forms.RightToLeft.Yes
            txtReportFileName.RightToLeft = System.Windows.Forms.RightToLeft.Yes
            txtReportDescription.RightToLeft = System.Windows.Forms.RightToLeft.Yes

        End If

        Me.Text = DILanguage.GetLanguageString("SAVEAS_REPORT_LAYOUT")

        tpArea.Text = DILanguage.GetLanguageString("AREA")
        lblAreaPrimary.Text = DILanguage.GetLanguageString("SELECT_DATA_BY")
        lblAreaSecondary.Text = DILanguage.GetLanguageString("INCLUDE_DATA_BY")
        lblAreaLevelShowData.Text = DILanguage.GetLanguageString("VIEW_DATA")

        tpTimePeriod.Text = DILanguage.GetLanguageString("TIMEPERIOD")
        chkTimePeriodMRD.Text = DILanguage.GetLanguageString("MOSTRECENT")
        lblTimePeriodFrom.Text = DILanguage.GetLanguageString("FROM")
        lblTimePeriodTo.Text = DILanguage.GetLanguageString("TO")
        lblTimePeriodExclude.Text = DILanguage.GetLanguageString("EXCLUDE")

        tpSource.Text = DILanguage.GetLanguageString("SOURCECOMMON")
        chkShowRecSources.Text = DILanguage.GetLanguageString("RECOMMENDED_SOURCES")

        tpSave.Text = DILanguage.GetLanguageString("SAVE")
        lblReportCategory.Text = DILanguage.GetLanguageString("CATEGORY")
        lblReportName.Text = DILanguage.GetLanguageString("FILENAME")
        lblReportDescription.Text = DILanguage.GetLanguageString("DESCRIPTION")

        ' A new ToolTip is created on each call and carries the button hints.
        Dim ttip As New ToolTip
        With ttip
            .SetToolTip(btnCancel, DILanguage.GetLanguageString("CANCEL"))
            .SetToolTip(btnBack, DILanguage.GetLanguageString("BACK"))
            .SetToolTip(btnNext, DILanguage.GetLanguageString("NEXT"))
            .SetToolTip(btnFinish, DILanguage.GetLanguageString("FINISH"))
            .SetToolTip(btnFormat, DILanguage.GetLanguageString("FORMAT"))
        End With

        UC.Common.CommonUtility.ApplyFont(Me)
    End Sub

    ''' <summary>
    ''' Copies control state into _ReportInfo. Area, time period and source settings are written
    ''' only in New and Edit modes, the file name only in New and SaveAs modes, and category and
    ''' description in every mode. Exceptions are swallowed, so a failure part-way leaves ReportInfo
    ''' partly updated.
    ''' </summary>
    Private Sub SetReportInfo()
        Try
            If _ReportMode = Mode.NewReport Or _ReportMode = Mode.EditReport Then
                _ReportInfo.AreaSelection.PrimaryAreaLevel = -1
                _ReportInfo.AreaSelection.SecondryAreaLevels = String.Empty
                _ReportInfo.AreaSelection.PrimaryAreaLevel = cboAreaPrimaryLevel.SelectedValue
                For Each ctrl As System.Windows.Forms.Control In Me.pnlAreaLevel.Controls
                    If ctrl.Name.StartsWith(SecondaryLevelCheckboxPrefix) Then
                        If DirectCast(ctrl, System.Windows.Forms.CheckBox).Checked Then
                            ' Every checked level is appended with a leading comma, and the first
                            ' character is removed afterwards. For example, levels 1 and 3 give
                            ' ",1,3" and then "1,3", in panel row order.
                            _ReportInfo.AreaSelection.SecondryAreaLevels += "," & ctrl.Tag
                        End If
                    ElseIf ctrl.Name.StartsWith(ViewDataCheckboxPrefix) Then
                        ' A level without a format entry gets one with the user's language font,
                        ' black on white and near alignment, so the Item lookup below always finds
                        ' an entry.
                        If Not _ReportInfo.LevelFormat.Contains(DirectCast(ctrl, System.Windows.Forms.CheckBox).Tag.ToString) Then
                            Dim FSetting As FontSetting = New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.FontSetting(goUserPreference.Language.FontName, goUserPreference.Language.FontStyle, goUserPreference.Language.FontSize, Color.Black, Color.White, StringAlignment.Near, True)
                            _ReportInfo.LevelFormat.Add(New AreaLevelFormat(DirectCast(ctrl, System.Windows.Forms.CheckBox).Tag.ToString, FSetting))
                        End If
                        ' Every view-data box writes its state, unchecked ones included, so
                        ' ShowDataValues matches the grid as it is now.
                        _ReportInfo.LevelFormat.Item(DirectCast(ctrl, System.Windows.Forms.CheckBox).Tag.ToString).ShowDataValues = DirectCast(ctrl, System.Windows.Forms.CheckBox).Checked
                    End If
                Next

                If _ReportInfo.AreaSelection.SecondryAreaLevels.Length > 0 Then
                    _ReportInfo.AreaSelection.SecondryAreaLevels = _ReportInfo.AreaSelection.SecondryAreaLevels.Substring(1)
                End If

                _ReportInfo.TimePeriodSelection.MRD = chkTimePeriodMRD.Checked

                ' From/To: index 0 of the To combo means the most recent period, giving IsToMRD
                ' True and an empty ToTimePeriod. Any other index stores its text. When the option
                ' is unchecked, all three fields are cleared.
                If chkTimePeriodFromTo.Checked Then
                    _ReportInfo.TimePeriodSelection.FromTimePeriod = cboTimePeriodFrom.Text
                    If cboTimePeriodTo.SelectedIndex = 0 Then
                        _ReportInfo.TimePeriodSelection.IsToMRD = True
                        _ReportInfo.TimePeriodSelection.ToTimePeriod = String.Empty
                    Else
                        _ReportInfo.TimePeriodSelection.IsToMRD = False
                        _ReportInfo.TimePeriodSelection.ToTimePeriod = cboTimePeriodTo.Text
                    End If
                Else
                    _ReportInfo.TimePeriodSelection.FromTimePeriod = String.Empty
                    _ReportInfo.TimePeriodSelection.ToTimePeriod = String.Empty
                    _ReportInfo.TimePeriodSelection.IsToMRD = False
                End If

                ' Rebuilt from scratch with the same leading-comma scheme; for example, 2004 and
                ' 2006 checked give "2004,2006".
                _ReportInfo.TimePeriodSelection.ExcludeTimePeriods = String.Empty
                For i As Integer = 0 To lstTimePeriodExclude.Items.Count - 1
                    If lstTimePeriodExclude.GetItemChecked(i) Then
                        _ReportInfo.TimePeriodSelection.ExcludeTimePeriods += "," & lstTimePeriodExclude.Items(i).ToString
                    End If
                Next
                If _ReportInfo.TimePeriodSelection.ExcludeTimePeriods.Length > 0 Then
                    _ReportInfo.TimePeriodSelection.ExcludeTimePeriods = _ReportInfo.TimePeriodSelection.ExcludeTimePeriods.Substring(1)
                End If

                _ReportInfo.SourceSelection.UseRecommendedSources = chkShowRecSources.Checked

            End If

            If _ReportMode = Mode.NewReport Or _ReportMode = Mode.SaveAsReport Then
                ' Uses the same transformation as btnFinish_Click, so the stored name is the one
                ' whose existence was checked there.
                _ReportInfo.ReportFileName = DICommon.GetValidFileName(txtReportFileName.Text.Trim) & ".xml"
            End If
            ' Text is used rather than the selected item, so a newly typed category is kept as
            ' well as one picked from the list.
            _ReportInfo.ReportCategory = cboCategory.Text
            _ReportInfo.ReportDescription = txtReportDescription.Text

        Catch ex As Exception

        End Try


    End Sub

#End Region

#Region " Control Events "

    ''' <summary>
    ''' SetControls runs first because both branches below, and ApplyLanguageSettings, work on
    ''' controls it fills. In save-as mode only the Save tab remains, with Back and Next disabled.
    ''' Otherwise ChangeStep(True) from step 1 sets up the first page.
    ''' </summary>
    Private Sub frmReportLayout1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetControls()

        If _ReportMode = Mode.SaveAsReport Then
            tcReportLayout.TabPages.Remove(tpArea)
            tcReportLayout.TabPages.Remove(tpTimePeriod)
            tcReportLayout.TabPages.Remove(tpSource)

            btnBack.Enabled = False
            btnNext.Enabled = False

            CancelTabSelection = False
            tcReportLayout.SelectedIndex = 0
            CancelTabSelection = True
            ' Index 0 was already selected (Area), so no change shows the Save page by itself.
            tpSave.Show()
        Else
            ChangeStep(True)
        End If

        ' Categories are gathered from disk after the restore, and the language settings are
        ' applied last.
        AddCategories()
        ApplyLanguageSettings()

    End Sub

    ''' <summary>
    ''' Choosing a primary level checks its secondary box. With SelectParent raised, that box's
    ''' handler also checks the levels whose tags sort below it.
    ''' </summary>
    Private Sub cboAreaPrimaryLevel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAreaPrimaryLevel.SelectedIndexChanged
        If Not SuppressAreaSelectedIndexChanged Then
            SelectParent = True
            For Each ctrl As System.Windows.Forms.Control In Me.pnlAreaLevel.Controls
                If ctrl.Tag = cboAreaPrimaryLevel.SelectedValue And ctrl.Name.StartsWith(SecondaryLevelCheckboxPrefix) Then
                    DirectCast(ctrl, System.Windows.Forms.CheckBox).Checked = True
                End If
            Next
            SelectParent = False
        End If
    End Sub

    ''' <summary>
    ''' The primary level's secondary box cannot be unchecked: it is set back on, which raises this
    ''' handler again. ildp ends up as the tag of the last checked secondary box in panel order.
    ''' Tags are compared as text.
    ''' </summary>
    Private Sub chkSecondary_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not SuppressAreaCheckedChanged Then
            Dim SelectedAreaLevel As CheckBox = sender
            If SelectedAreaLevel.Tag = cboAreaPrimaryLevel.SelectedValue Then
                SelectedAreaLevel.Checked = True
            End If
            Dim ildp As String = String.Empty
            For Each ctrl As System.Windows.Forms.Control In Me.pnlAreaLevel.Controls
                If ctrl.Name.StartsWith(SecondaryLevelCheckboxPrefix) Then
                    If DirectCast(ctrl, System.Windows.Forms.CheckBox).Checked Then
                        ildp = ctrl.Tag
                    End If
                End If
            Next

            If SelectParent Then
                For Each ctrl As System.Windows.Forms.Control In Me.pnlAreaLevel.Controls
                    If ctrl.Tag < ildp And ctrl.Name.StartsWith(SecondaryLevelCheckboxPrefix) Then
                        If DirectCast(ctrl, System.Windows.Forms.CheckBox).Checked Then
                            ' A lower level's view-data box is turned on only if that level was
                            ' already checked before this pass. Checking the secondary box on the
                            ' next line runs this handler for it as well.
                            DirectCast(Me.pnlAreaLevel.Controls.Item(ViewDataCheckboxPrefix & ctrl.Tag), System.Windows.Forms.CheckBox).Checked = True
                        End If
                        DirectCast(ctrl, System.Windows.Forms.CheckBox).Checked = True
                    End If
                Next
            End If

            ' The paired view-data box, found by prefix plus tag, follows this box, so unchecking
            ' a level also turns off its data values.
            DirectCast(Me.pnlAreaLevel.Controls.Item(ViewDataCheckboxPrefix & DirectCast(sender, System.Windows.Forms.CheckBox).Tag), System.Windows.Forms.CheckBox).Checked = DirectCast(sender, System.Windows.Forms.CheckBox).Checked
            SelectedAreaLevel = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Keeps each view-data box consistent with the secondary boxes. A box is forced off when its
    ''' level is not included, and the box of the last checked level in panel order is forced on.
    ''' Example: with levels 1 and 3 included, view-data 2 cannot be checked, 3 cannot be unchecked,
    ''' and 1 is free. Setting Checked here runs the handler again, and the repeat finds nothing to
    ''' change.
    ''' </summary>
    Private Sub chkViewData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not SuppressAreaCheckedChanged Then
            Dim ChechCkb As String = String.Empty
            Dim ChechCkbport As String = String.Empty
            Dim IsExist As Boolean = False
            For Each ctrl As System.Windows.Forms.Control In Me.pnlAreaLevel.Controls
                If ctrl.Name.StartsWith(SecondaryLevelCheckboxPrefix) Then
                    If DirectCast(ctrl, System.Windows.Forms.CheckBox).Checked Then
                        ChechCkb = ctrl.Tag
                    End If
                    If DirectCast(ctrl, System.Windows.Forms.CheckBox).Tag = DirectCast(sender, System.Windows.Forms.CheckBox).Tag AndAlso DirectCast(ctrl, System.Windows.Forms.CheckBox).Checked Then
                        IsExist = True
                    End If
                End If
            Next

            If Not IsExist Then
                DirectCast(sender, System.Windows.Forms.CheckBox).Checked = False
            End If
            If DirectCast(sender, System.Windows.Forms.CheckBox).Tag = ChechCkb Then
                DirectCast(sender, System.Windows.Forms.CheckBox).Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' SetReportInfo runs first so that LevelFormat has an entry, with current ShowDataValues, for
    ''' every level before the format dialog opens. At least two secondary levels are required; for
    ''' example, "1,3" passes and "3" shows a message instead. Exceptions are swallowed.
    ''' </summary>
    Private Sub btnFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFormat.Click
        Try
            ' assigning showDataValues for area level 
            SetReportInfo()
            If DICommon.SplitString(_ReportInfo.AreaSelection.SecondryAreaLevels, ",").Length > 1 Then
                Dim TFprmt As New frmTable1
                TFprmt.PresentationMode = frmTable1.TablePresentationMode.SingleStepMode
                TFprmt.TablePresentation = _TablePresentation
                TFprmt.ReportInfo = _ReportInfo
                TFprmt.WizardMode = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.Report
                TFprmt.DbConnection = _DBConnection
                TFprmt.DbQuery = _DBQueries
                TFprmt.ShowAreaLevelFormat = True
                TFprmt.miPgNumber = 5
                TFprmt.ApplyCustomSize = True
                TFprmt.ShowDialog()
                ' Once the modal dialog closes, its template style is saved as an XML file in the
                ' Format folder under the stock folder, and its level formats replace those in
                ' ReportInfo.
                TFprmt.TablePresentation.TemplateStyle.SaveStyleTemplate(System.IO.Path.Combine(System.IO.Path.Combine(gsFldrStock, "Format"), TFprmt.TablePresentation.TemplateFileName & ".xml"), TFprmt.TablePresentation.TemplateStyle)
                _ReportInfo.LevelFormat = TFprmt.TablePresentation.TemplateStyle.LevelFormat
                TFprmt.Dispose()

            Else
                GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.InvalidAreaLevelForData)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Cancel does not call SetReportInfo, but a Format click before it will already have written
    ''' the current choices into ReportInfo.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ChangeStep(True)
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ChangeStep(False)
    End Sub

    ''' <summary>
    ''' Checks are made in order: empty file name, then an existing file in new and save-as modes,
    ''' then an empty From or To while From/To is checked. Each failure moves to the relevant page,
    ''' shows a message and stops. Only when all pass does ReportInfo get filled and the dialog
    ''' close with OK.
    ''' </summary>
    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        If txtReportFileName.Text.Trim.Length = 0 Then
            ' Step 4 plus a forward move stays at 4 because of the clamp, which reselects the Save
            ' page.
            CurrentStep = 4
            ChangeStep(False)
            GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.FileNameRequired)
            txtReportFileName.Focus()
        Else
            ' Uses the same name transformation as SetReportInfo, so the existence check tests the
            ' exact file name that will be stored.
            Dim iFileName As String = DICommon.GetValidFileName(txtReportFileName.Text.Trim) & ".xml"
            ' Edit mode skips this check because the report keeps its existing file name.
            If (_ReportMode = Mode.NewReport Or _ReportMode = Mode.SaveAsReport) AndAlso File.Exists(IO.Path.Combine(gsFldrReports, iFileName)) Then
                If File.Exists(IO.Path.Combine(gsFldrReports, iFileName)) Then

                    GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.ReportExists)
                    txtReportFileName.Focus()
                    txtReportFileName.SelectAll()
                    Exit Sub
                End If
            End If

            If chkTimePeriodFromTo.Checked Then
                If cboTimePeriodFrom.SelectedIndex = -1 Then
                    ' Setting 3 and stepping back lands on step 2, the page that follows Area,
                    ' where the time period controls sit.
                    CurrentStep = 3
                    ChangeStep(True)
                    GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.TimePeriodEmpty)
                    cboTimePeriodFrom.Focus()
                    Exit Sub
                End If
                If cboTimePeriodTo.SelectedIndex = -1 Then
                    CurrentStep = 3
                    ChangeStep(True)
                    GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.TimePeriodEmpty)
                    cboTimePeriodTo.Focus()
                    Exit Sub
                End If
            End If

            SetReportInfo()

            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Cancels every tab change unless ChangeStep or Load has just lowered the flag, so pages
    ''' change only through the wizard buttons.
    ''' </summary>
    Private Sub tcReportLayout_Selecting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tcReportLayout.Selecting
        e.Cancel = CancelTabSelection
    End Sub

#End Region

End Class
