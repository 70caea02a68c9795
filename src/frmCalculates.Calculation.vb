' Lists the six calculation types, turns wizard list views into DataTables, and copies the form's
' shared state into the Calculate component, whose events this partial class then handles.
' Calculate is given msTempLogFile and msTempDEFile as its temp paths, and its completion events
' reopen those same files in a wizard panel. The ShowExcel preference decides whether the file is
' shown by embedding the goExcel window or through the moSpreadsheet control. Other handlers
' switch the cursor, drive the status-bar progress bar and write indicator and unit back into
' step-one controls. Double-clicking a list entry starts the wizard for that entry's numeric
' value.
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibSDMX
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports System.Globalization
Imports System.Resources
Imports System.Data.OleDb
Imports System.Threading
Imports Microsoft.VisualBasic.FileIO

Partial Public Class frmCalculates
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    'Decalre local variables



    Private Sub FillCalculateOptions()

        ' The language document is loaded once and used for all six lookups, then released by
        ' setting it to Nothing at the end.
        Dim lxmlDE As Xml.XmlDocument = GetLanguageFile()
        Dim ldt As New DataTable
        Dim lsListItem(1) As String ' 0-> Text, 1-> Value

        ' Both columns are untyped, so they hold strings; the Value column ends up holding "1" to
        ' "6" as text.
        ldt.Columns.Add("Name")
        ldt.Columns.Add("Value")

        Dim i As Integer
        ' One entry per wizard type, numbered 1 to 6; the list text comes from the language file
        ' under the upper-cased name of the type (WizardType gives some values several names, so
        ' the name is not taken from the enum).
        For i = 1 To 6

            ' Index i - 1 maps the loop counter onto the comma list: i = 1 gives PERCENT, i = 3
            ' gives COMPOSITEINDEX, i = 6 gives USERDEFINEDFORMULA.
            lsListItem(0) = GetLngStringValue(lxmlDE, Split("PERCENT,HUNDREDMINUS,COMPOSITEINDEX,SUBTOTAL,TRANSFORMUNIT,USERDEFINEDFORMULA", ",")(i - 1))
            ' The integer is stored in a String slot, so it becomes "3" for i = 3;
            ' lstCalculate_DoubleClick converts it back with CType.
            lsListItem(1) = CType(i, Integer)
            ldt.Rows.Add(lsListItem)

        Next

        ' The binding is cleared before the new table is assigned, and DisplayMember and
        ' ValueMember name the two columns built above.
        lstCalculate.DataSource = Nothing
        lstCalculate.DataSource = ldt
        lstCalculate.DisplayMember = "Name"
        lstCalculate.ValueMember = "Value"

        lxmlDE = Nothing


    End Sub

    ''' <summary>
    ''' Builds one row per list item. The item's Tag must hold "IndicatorNId_SubgroupNId": Tag
    ''' "12_7" gives Indicator_NId "12" and Subgroup_Val_NId "7". A Tag of Nothing makes ToString
    ''' throw.
    ''' </summary>
    Public Function GetDataTableFromSelection(ByVal selectionListview As UC.DI_UCRTLControl.RTLListView) As DataTable

        Dim ldt As New DataTable
        ldt.Columns.Add("Indicator_Name")
        ldt.Columns.Add("Subgroup_Val")
        ldt.Columns.Add("Indicator_NId")
        ldt.Columns.Add("Subgroup_Val_NId")
        Dim dr As DataRow

        Dim i As Integer
        For i = 0 To selectionListview.Items.Count - 1
            dr = ldt.NewRow
            dr.Item("Indicator_Name") = selectionListview.Items(i).SubItems(0).Text

            Dim larr() As String = selectionListview.Items(i).Tag.ToString().Split("_")
            dr.Item("Indicator_NId") = larr(0)
            ' An item with a single subitem leaves both subgroup columns DBNull. An item with a
            ' second subitem but no underscore in its Tag makes larr(1) throw
            ' IndexOutOfRangeException.
            If selectionListview.Items(i).SubItems.Count > 1 Then
                dr.Item("Subgroup_Val") = selectionListview.Items(i).SubItems(1).Text
                dr.Item("Subgroup_Val_NId") = larr(1)
            End If
            ldt.Rows.Add(dr)

        Next
        ' AcceptChanges marks every row Unchanged, so callers get a table with no pending Added
        ' rows.
        ldt.AcceptChanges()


        Return ldt

    End Function

    ''' <summary>
    ''' Each item needs at least two subitems, giving level and level name. Checked is a Boolean
    ''' column, but unchecked items leave it DBNull rather than False.
    ''' </summary>
    Public Function GetDataTableFromAreaLevelSelection(ByVal selectionListview As UC.DI_UCRTLControl.RTLListView) As DataTable

        Dim lsCheckColumn As String = "Checked"
        Dim ldt As New DataTable
        ldt.Columns.Add("Area_Level")
        ldt.Columns.Add("Area_Level_Name")
        ldt.Columns.Add(lsCheckColumn, Type.GetType("System.Boolean"))


        Dim dr As DataRow

        Dim i As Integer
        For i = 0 To selectionListview.Items.Count - 1
            dr = ldt.NewRow
            dr.Item("Area_Level") = selectionListview.Items(i).SubItems(0).Text
            dr.Item("Area_Level_Name") = selectionListview.Items(i).SubItems(1).Text
            ' Column 2 is the Boolean Checked column, addressed by position.
            If selectionListview.Items(i).Checked = True Then dr.Item(2) = True

            ldt.Rows.Add(dr)

        Next
        ldt.AcceptChanges()


        Return ldt

    End Function

    ''' <summary>
    ''' Columns are filled by position from subitems 0 to 2, so every item must have at least three
    ''' subitems or the indexer throws.
    ''' </summary>
    Public Function GetDataTableFromUserFormulaStep1Selection(ByVal selectionListview As UC.DI_UCRTLControl.RTLListView) As DataTable

        Dim lsLabelColName As String = "Label"
        Dim ldt As New DataTable
        ldt.Columns.Add("Indicator_Name")
        ldt.Columns.Add("Subgroup_Val")
        ldt.Columns.Add(lsLabelColName)


        Dim dr As DataRow

        Dim i As Integer
        For i = 0 To selectionListview.Items.Count - 1
            dr = ldt.NewRow
            dr.Item(0) = selectionListview.Items(i).SubItems(0).Text
            dr.Item(1) = selectionListview.Items(i).SubItems(1).Text
            dr.Item(2) = selectionListview.Items(i).SubItems(2).Text

            ldt.Rows.Add(dr)

        Next
        ldt.AcceptChanges()


        Return ldt

    End Function

    ''' <summary>
    ''' Copies everything the Calculate component reads from this form. Values are taken at call
    ''' time, so later changes to the form fields reach Calculate only when this method runs again.
    ''' </summary>
    Private Sub SetBALCalculateCommonProperties()
        '-----------------------------------
        Dim dv As New DataView(goDIDataView.GetPresentationData.ToTable())

        ' Only rows whose DataType is 1 are kept. ToTable then copies them into a new table, so
        ' Calculate works on its own snapshot rather than on goDIDataView.
        dv.RowFilter = "DataType=1"

        Calculate.PresentationData = New DataView(dv.ToTable)
        '-----------------------------------

        Calculate.DBConnection = goDIConnection
        ' Connection and queries are the shared global objects, handed over unchanged.
        Calculate.DBQueries = goDIQueries
        Calculate.LogFilePath = Me.msLogFile
        Calculate.TempLogFilePath = Me.msTempLogFile
        Calculate.FontName = goUserPreference.Language.FontName
        Calculate.FontSize = goUserPreference.Language.FontSize
        Calculate.TitleFontSize = miTitleFontSize
        ' Calculate receives the active wizard type and the language file path that this form
        ' uses.
        Calculate.ApplicationWizardType = Me.meWizardType
        Calculate.LangFilePath = gsLanguageFilePath

        '************************************

        Calculate.DESheetInformation.Indicator = moDESheetInfo.Indicator
        ' Sheet information is copied field by field from moDESheetInfo instead of sharing the
        ' object.
        Calculate.DESheetInformation.Unit = moDESheetInfo.Unit
        Calculate.DESheetInformation.Subgroup = moDESheetInfo.Subgroup
        Calculate.DESheetInformation.IndicatorGUID = moDESheetInfo.IndicatorGUID
        Calculate.DESheetInformation.UnitGUID = moDESheetInfo.UnitGUID
        Calculate.DESheetInformation.SubgroupGUID = moDESheetInfo.SubgroupGUID
        Calculate.DESheetInformation.SectorName = moDESheetInfo.SectorName
        Calculate.DESheetInformation.SectorGUID = moDESheetInfo.SectorGUID
        Calculate.DESheetInformation.ClassName = moDESheetInfo.ClassName
        Calculate.DESheetInformation.ClassGUID = moDESheetInfo.ClassGUID
        '************************************
        Calculate.DESFilePath = Me.msDEFile
        Calculate.TempDESFilePath = Me.msTempDEFile
        ' The classification index chosen on the form goes through unchanged.
        Calculate.SelectedClassificationIndex = miClassificationIndex

        ''************************************

    End Sub

    ''' <summary>
    ''' Shows the temp log workbook in the panel named by ParentPanelName, compared
    ''' case-insensitively against one panel per wizard type. If no name matches, the workbook is
    ''' still opened and shown, but it is not moved into a panel.
    ''' </summary>
    Private Sub Calculate_CalculteStepCompleted(ByVal ParentPanelName As String) Handles Calculate.CalculteStepCompleted
        '------------------------------------------
        'Show in temp logfile found in installation path
        '------------------------------------------
        Dim originalCultureInfo As CultureInfo = Thread.CurrentThread.CurrentCulture

        ' The thread culture captured above is restored after this block. Because the Catch
        ' swallows exceptions, the restore also runs when opening or saving fails.
        Try
            If goUserPreference.General.ShowExcel = True Then
                ' msTempLogFile is the same path given to Calculate as TempLogFilePath, so this
                ' opens the log Calculate has just written.
                goExcel.ExcelApp.Workbooks.Open(msTempLogFile)

                If String.Compare(ParentPanelName, pnl1_4.Name, True) = 0 Then
                    ' SetParent receives the panel's window handle as Int32 and is followed by
                    ' SetAppSize for the same panel.
                    goExcel.SetParent(pnl1_4.Handle.ToInt32())
                    goExcel.SetAppSize(pnl1_4, False, True)
                ElseIf String.Compare(ParentPanelName, pnl2_3.Name, True) = 0 Then
                    goExcel.SetParent(pnl2_3.Handle.ToInt32())
                    goExcel.SetAppSize(pnl2_3, False, True)
                ElseIf String.Compare(ParentPanelName, pnl3_4.Name, True) = 0 Then
                    goExcel.SetParent(pnl3_4.Handle.ToInt32())
                    goExcel.SetAppSize(pnl3_4, False, True)
                ElseIf String.Compare(ParentPanelName, pnl4_3.Name, True) = 0 Then
                    goExcel.SetParent(pnl4_3.Handle.ToInt32())
                    goExcel.SetAppSize(pnl4_3, False, True)
                ElseIf String.Compare(ParentPanelName, pnl5_4.Name, True) = 0 Then
                    goExcel.SetParent(pnl5_4.Handle.ToInt32())
                    goExcel.SetAppSize(pnl5_4, False, True)
                ElseIf String.Compare(ParentPanelName, pnl6_3.Name, True) = 0 Then
                    goExcel.SetParent(pnl6_3.Handle.ToInt32())
                    goExcel.SetAppSize(pnl6_3, False, True)
                End If

                goExcel.ExcelApp.Visible = True
                ' Saving after display writes the opened workbook back to its file.
                goExcel.ExcelApp.ActiveWorkbook.Save()
            Else

                If String.Compare(ParentPanelName, pnl1_4.Name, True) = 0 Then
                    ' The Contains check keeps a single moSpreadsheet instance in the panel when
                    ' the same step completes again.
                    If Not pnl1_4.Controls.Contains(Me.moSpreadsheet) Then
                        pnl1_4.Controls.Add(Me.moSpreadsheet)
                    End If
                ElseIf String.Compare(ParentPanelName, pnl2_3.Name, True) = 0 Then
                    If Not pnl2_3.Controls.Contains(Me.moSpreadsheet) Then
                        pnl2_3.Controls.Add(Me.moSpreadsheet)
                    End If
                ElseIf String.Compare(ParentPanelName, pnl3_4.Name, True) = 0 Then
                    If Not pnl3_4.Controls.Contains(Me.moSpreadsheet) Then
                        pnl3_4.Controls.Add(Me.moSpreadsheet)
                    End If
                ElseIf String.Compare(ParentPanelName, pnl4_3.Name, True) = 0 Then
                    If Not pnl4_3.Controls.Contains(Me.moSpreadsheet) Then
                        pnl4_3.Controls.Add(Me.moSpreadsheet)
                    End If
                ElseIf String.Compare(ParentPanelName, pnl5_4.Name, True) = 0 Then
                    If Not pnl5_4.Controls.Contains(Me.moSpreadsheet) Then
                        pnl5_4.Controls.Add(Me.moSpreadsheet)
                    End If
                ElseIf String.Compare(ParentPanelName, pnl6_3.Name, True) = 0 Then
                    If Not pnl6_3.Controls.Contains(Me.moSpreadsheet) Then
                        pnl6_3.Controls.Add(Me.moSpreadsheet)
                    End If
                End If

                moSpreadsheet.Dock = DockStyle.Fill
                moSpreadsheet.BringToFront()
                moSpreadsheet.Visible = True
                ' The workbook is reloaded from disk on every completion and replaces whatever the
                ' control showed before.
                moSpreadsheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(msTempLogFile)
                ' The lock is held only around SaveAs, and Finally releases it even if the save
                ' throws. Excel8 writes the file back in the Excel 97-2003 binary format.
                moSpreadsheet.GetLock()
                Try
                    moSpreadsheet.ActiveWorkbook.SaveAs(msTempLogFile, SpreadsheetGear.FileFormat.Excel8)
                Finally
                    moSpreadsheet.ReleaseLock()
                End Try
            End If

        Catch ex As Exception
            ' Errors are shown to the user in a message box and not rethrown.
            MsgBox(ex.Message)
        End Try
        Thread.CurrentThread.CurrentCulture = originalCultureInfo
    End Sub


    ''' <summary>
    ''' Works like the log handler but for the data-entry file and the next panel of each wizard.
    ''' DESLastDataRowIndex is stored in miCtrFillTo before anything is shown.
    ''' </summary>
    Private Sub Calculate_FillDESheetDataCompleted(ByVal ParentPanelName As String) Handles Calculate.FillDESheetDataCompleted
        Me.miCtrFillTo = Calculate.DESLastDataRowIndex

        Dim originalCultureInfo As CultureInfo = Thread.CurrentThread.CurrentCulture

        Try
            If goUserPreference.General.ShowExcel = True Then
                goExcel.ExcelApp.Workbooks.Open(msTempDEFile)

                If String.Compare(ParentPanelName, pnl1_5.Name, True) = 0 Then
                    goExcel.SetParent(pnl1_5.Handle.ToInt32())
                    goExcel.SetAppSize(pnl1_5, False, True)
                ElseIf String.Compare(ParentPanelName, pnl2_4.Name, True) = 0 Then
                    goExcel.SetParent(pnl2_4.Handle.ToInt32())
                    goExcel.SetAppSize(pnl2_4, False, True)
                ElseIf String.Compare(ParentPanelName, pnl3_5.Name, True) = 0 Then
                    goExcel.SetParent(pnl3_5.Handle.ToInt32())
                    goExcel.SetAppSize(pnl3_5, False, True)
                ElseIf String.Compare(ParentPanelName, pnl4_4.Name, True) = 0 Then
                    goExcel.SetParent(pnl4_4.Handle.ToInt32())
                    goExcel.SetAppSize(pnl4_4, False, True)
                ElseIf String.Compare(ParentPanelName, pnl5_5.Name, True) = 0 Then
                    goExcel.SetParent(pnl5_5.Handle.ToInt32())
                    goExcel.SetAppSize(pnl5_5, False, True)
                ElseIf String.Compare(ParentPanelName, pnl6_4.Name, True) = 0 Then
                    goExcel.SetParent(pnl6_4.Handle.ToInt32())
                    goExcel.SetAppSize(pnl6_4, False, True)
                End If

                goExcel.ExcelApp.Visible = True
                goExcel.ExcelApp.ActiveWorkbook.Save()
            Else
                If String.Compare(ParentPanelName, pnl1_5.Name, True) = 0 Then
                    ' Control.Contains is true for any descendant, not only for a direct child as
                    ' Controls.Contains is in the log handler.
                    If Not pnl1_5.Contains(Me.moSpreadsheet) Then
                        pnl1_5.Controls.Add(Me.moSpreadsheet)
                    End If
                ElseIf String.Compare(ParentPanelName, pnl2_4.Name, True) = 0 Then
                    If Not pnl2_4.Contains(Me.moSpreadsheet) Then
                        pnl2_4.Controls.Add(Me.moSpreadsheet)
                    End If
                ElseIf String.Compare(ParentPanelName, pnl3_5.Name, True) = 0 Then
                    If Not pnl3_5.Contains(Me.moSpreadsheet) Then
                        pnl3_5.Controls.Add(Me.moSpreadsheet)
                    End If
                ElseIf String.Compare(ParentPanelName, pnl4_4.Name, True) = 0 Then
                    If Not pnl4_4.Contains(Me.moSpreadsheet) Then
                        pnl4_4.Controls.Add(Me.moSpreadsheet)
                    End If
                ElseIf String.Compare(ParentPanelName, pnl5_5.Name, True) = 0 Then
                    If Not pnl5_5.Contains(Me.moSpreadsheet) Then
                        pnl5_5.Controls.Add(Me.moSpreadsheet)
                    End If
                ElseIf String.Compare(ParentPanelName, pnl6_4.Name, True) = 0 Then
                    If Not pnl6_4.Contains(Me.moSpreadsheet) Then
                        pnl6_4.Controls.Add(Me.moSpreadsheet)
                    End If
                End If

                ' msTempDEFile is the path given to Calculate as TempDESFilePath.
                moSpreadsheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(msTempDEFile)
                moSpreadsheet.Dock = DockStyle.Fill
                moSpreadsheet.BringToFront()
                moSpreadsheet.Visible = True
                moSpreadsheet.GetLock()
                Try
                    moSpreadsheet.ActiveWorkbook.SaveAs(msTempDEFile, SpreadsheetGear.FileFormat.Excel8)
                Finally
                    moSpreadsheet.ReleaseLock()
                End Try
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Thread.CurrentThread.CurrentCulture = originalCultureInfo
    End Sub

    ''' <summary>
    ''' Hides both status-bar progress bars together.
    ''' </summary>
    Private Sub Calculate_HideProgBar() Handles Calculate.HideProgBar
        moStatusBar.progressBar.Visible = False
        moStatusBar.progressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' True restores the default cursor, and False shows the wait cursor while Calculate works.
    ''' </summary>
    Private Sub Calculate_SetCursorType(ByVal IsDefault As Boolean) Handles Calculate.SetCursorType
        If IsDefault = True Then
            Me.Cursor = Cursors.Default
        Else
            Me.Cursor = Cursors.WaitCursor
        End If

    End Sub

    Private Sub Calculate_SetProgress(ByVal value As Integer) Handles Calculate.SetProgress
        ' A value of 1 reinitialises the bar through SetLocalProgressbar with 1 and 100. Other
        ' values are assigned directly, so they must lie within the bar's Minimum to Maximum or
        ' ProgressBar.Value throws.
        If value = 1 Then
            Me.SetLocalProgressbar(moStatusBar.progressBar, 1, 100)
        Else
            moStatusBar.progressBar.Value = value
        End If

    End Sub

    ''' <summary>
    ''' Updating moDESheetInfo as well as the controls means the next
    ''' SetBALCalculateCommonProperties call passes these values back to Calculate.
    ''' </summary>
    Private Sub Calculate_SetStep3IndicatorAndUnit(ByVal indicator As String, ByVal unit As String) Handles Calculate.SetStep3IndicatorAndUnit
        '-----------------------------------------
        'Set indicator_unit values into respective combo and textboxes
        '-----------------------------------------

        moDESheetInfo.Indicator = indicator
        moDESheetInfo.Unit = unit

        cbo1_3_Indicator.Text = moDESheetInfo.Indicator
        txt1_3_Unit.Text = moDESheetInfo.Unit

    End Sub

    ''' <summary>
    ''' Unlike the general step handlers, this one and the two below always use the Excel host,
    ''' whatever ShowExcel says. Each is tied to a fixed panel: pnl2_3, pnl3_4 and pnl1_4.
    ''' </summary>
    Private Sub Calculate_Step2_3Completed() Handles Calculate.Step2_3Completed
        goExcel.ExcelApp.Workbooks.Open(msTempLogFile)
        goExcel.SetParent(pnl2_3.Handle.ToInt32())
        goExcel.SetAppSize(pnl2_3, False, True)
        goExcel.ExcelApp.Visible = True
        goExcel.ExcelApp.ActiveWorkbook.Save()
    End Sub

    '------------------------------------------
    'Loading logfile from installation path
    '------------------------------------------
    Private Sub Calculate_Step3_4Completed() Handles Calculate.Step3_4Completed
        goExcel.ExcelApp.Workbooks.Open(msTempLogFile)
        goExcel.SetParent(pnl3_4.Handle.ToInt32())
        goExcel.SetAppSize(pnl3_4, False, True)
        goExcel.ExcelApp.Visible = True
        goExcel.ExcelApp.ActiveWorkbook.Save()
    End Sub

    Private Sub Calculate_Step4Completed() Handles Calculate.Step4Completed
        goExcel.ExcelApp.Workbooks.Open(msTempLogFile)
        goExcel.SetParent(pnl1_4.Handle.ToInt32())
        goExcel.SetAppSize(pnl1_4, False, True)
        goExcel.ExcelApp.Visible = True
        goExcel.ExcelApp.ActiveWorkbook.Save()
    End Sub

    ''' <summary>
    ''' Double-clicks with nothing selected are ignored. SelectedValue is the "1" to "6" text from
    ''' the Value column, converted to the Integer that LoadCalculateWizard takes.
    ''' </summary>
    Private Sub lstCalculate_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCalculate.DoubleClick
        If lstCalculate.SelectedItems.Count = 0 Then Exit Sub
        LoadCalculateWizard(CType(lstCalculate.SelectedValue, Integer))
    End Sub
End Class
