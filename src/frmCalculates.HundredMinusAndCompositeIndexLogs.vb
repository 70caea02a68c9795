' The partial form hands the user's list-view selections and grid edits to the shared Calculate
' object, which builds the 100-minus and composite-index tables and summary logs. SetTableStyle
' defines the columns of either the weight grid (composite index) or the conversion grid
' (transform unit). SetDataGrid then binds a freshly built table whose name and column names match
' those mapping names. SetTableStyle must run first, because the weight-grid binding looks its
' style up by name. Each fill method sets the common properties first, then the step's own
' properties, then calls the matching Calculate method.
#Region "IMPORTS"

Imports GaltaRio.Lib.DI_LibBAL.UI.Calculates
Imports GaltaRio.Lib.DI_LibBAL
#End Region

Partial Public Class frmCalculates
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "MEMBER VARIABLES"

#End Region
#Region "Fill"
    ''' <summary>
    ''' Creates 100 minus table and summary log. 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Fill100MinusSummaryLog()
        Try
            ' Common properties go in before the step-specific ones below, so the later
            ' assignments are the ones in force when the fill runs.
            SetBALCalculateCommonProperties()


            ' The selected list view is turned into a table here, so the calculation works on the
            ' selection as it stands at this moment.
            Calculate.Step1SelectionDataTable = GetDataTableFromSelection(lv2_1_Selected)
            Calculate.DecimalUpDownControlValue = nud2_2_Decimals.Value
            Calculate.ApplicationWizardType = WizardType._100Minus
            ' The selection, decimals and wizard type must already be set before this call,
            ' because it reads them from the Calculate object.
            Calculate.Fill100MinusSummaryLog()

            'Fill Class Object moDESheetInfo for creating SheetName
            moDESheetInfo.SubgroupGUID = Calculate.DESheetInformation.SubgroupGUID
            ' These are copied only when the fill call returns normally; if it throws,
            ' moDESheetInfo keeps its earlier subgroup values.
            moDESheetInfo.Subgroup = Calculate.DESheetInformation.Subgroup

        Catch ex As ApplicationException
            ' Only ApplicationException is caught and shown to the user; any other exception type
            ' propagates to the caller.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region
#Region "Show / Hide Subgroup"

    Private Sub chk3_1_SubGroup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk3_1_SubGroup.CheckedChanged
        ' Changes made while mbFormLoad is False do not update mbShowSubgroup or rebuild the list
        ' views. The flag is later read by SetDataGrid and FillCompositeIndexSummaryLog.
        If mbFormLoad Then
            mbShowSubgroup = chk3_1_SubGroup.Checked
            SetListView()
        End If
    End Sub

#End Region
#Region "SetDataGrid"
    ''' <summary>
    ''' Sets table style for data grids
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetTableStyle()

        Dim otableStyle As DataGridTableStyle = New DataGridTableStyle
        Dim oColumnHighIsGood As DataGridBoolColumn
        Dim oColumnIndicator As DataGridTextBoxColumn
        Dim oColumnWeight As DataGridTextBoxColumn
        Dim oColumnUnit As DataGridTextBoxColumn
        Dim oColumnConversion As DataGridTextBoxColumn

        ' With sorting off, rows stay in the order SetDataGrid adds them, so the remainder weight
        ' stays on the last row.
        otableStyle.AllowSorting = False
        otableStyle.RowHeadersVisible = False

        'Add table style to dataGrid based on Calculate Wizard type
        If meWizardType = WizardType.CompositeIndex Then

            ' This must equal the DataTable name used in SetDataGrid; otherwise the grid ignores
            ' this style and shows default columns.
            otableStyle.MappingName = "tblWeight"

            'First column will be Indicator
            oColumnIndicator = New DataGridTextBoxColumn
            With oColumnIndicator
                .MappingName = "Indicator"
                .HeaderText = msLangugeString.INDICATOR
                .NullText = ""
                .ReadOnly = True
                ' Two fixed 150-pixel columns plus a 5-pixel margin give 305, so the indicator
                ' column takes the rest of the grid width.
                .Width = dg3_2_Weight.Width - 305
            End With

            otableStyle.GridColumnStyles.Add(oColumnIndicator)

            'Second column will be Percent Weight
            oColumnWeight = New DataGridTextBoxColumn
            With oColumnWeight
                .MappingName = "Weight"
                .HeaderText = msLangugeString.PERCENT_WEIGHT
                ' Three characters are enough to type any whole percentage up to 100.
                .TextBox.MaxLength = 3
                .Alignment = HorizontalAlignment.Center
                .NullText = ""
                .Width = 150
            End With
            otableStyle.GridColumnStyles.Add(oColumnWeight)

            'Third column will be HighIsgood CheckBox
            oColumnHighIsGood = New DataGridBoolColumn
            With oColumnHighIsGood
                .MappingName = "HighIsGood"
                .HeaderText = msLangugeString.HIGHISGOOD
                .Alignment = HorizontalAlignment.Center
                .NullText = ""
                .Width = 150
            End With
            otableStyle.GridColumnStyles.Add(oColumnHighIsGood)

            'Clear old column if any & add new tableStyle
            dg3_2_Weight.TableStyles.Clear()
            dg3_2_Weight.TableStyles.Add(otableStyle)

        ElseIf meWizardType = WizardType.TransformUnit Then
            ' Unit_NId has no column style here, so it stays in the bound table but is not shown.
            otableStyle.MappingName = "tblConversion"

            'First column will be Unit
            oColumnUnit = New DataGridTextBoxColumn
            With oColumnUnit
                .MappingName = "Unit"
                .HeaderText = msLangugeString.UNIT
                .NullText = ""
                .ReadOnly = True
                ' The 200-pixel factor column plus a 5-pixel margin are subtracted, leaving the
                ' rest of the width for the unit name.
                .Width = dg5_2_Conversion.Width - 205
            End With
            otableStyle.GridColumnStyles.Add(oColumnUnit)

            'Second column will be Conversion Factor
            oColumnConversion = New DataGridTextBoxColumn
            With oColumnConversion
                .MappingName = "Factor"
                .HeaderText = msLangugeString.CONVERSION_FACTOR
                .Alignment = HorizontalAlignment.Center
                .NullText = ""
                .Width = 200
            End With
            otableStyle.GridColumnStyles.Add(oColumnConversion)

            'Clear old column if any & add new tableStyle
            dg5_2_Conversion.TableStyles.Clear()
            dg5_2_Conversion.TableStyles.Add(otableStyle)

        End If
    End Sub

    ''' <summary>
    ''' Sets Datagrid's Data source based on wizard type
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDataGrid()
        Dim otable As DataTable
        Dim oView As DataView
        Dim intCount As Integer
        Dim oDataRow As DataRow

        If meWizardType = WizardType.CompositeIndex Then
            'Set Weight table for Composite Index wizard
            Dim decFirstIndicatorWeight As Single

            'Create Weight table
            otable = New DataTable("tblWeight")
            otable.Columns.Add("Indicator", Type.GetType("System.String"))
            otable.Columns.Add("Weight", Type.GetType("System.Int32"))
            otable.Columns.Add("HighIsGood", Type.GetType("System.Boolean"))

            'List to run for loop
            With lv3_1_Selected
                'fill rows 
                For intCount = 0 To .Items.Count - 1

                    oDataRow = otable.NewRow

                    If mbShowSubgroup Then
                        oDataRow("Indicator") = .Items(intCount).SubItems(0).Text & " ~ " & .Items(intCount).SubItems(1).Text
                    Else
                        oDataRow("Indicator") = .Items(intCount).SubItems(0).Text
                    End If

                    If intCount = .Items.Count - 1 Then
                        oDataRow("Weight") = 100 - decFirstIndicatorWeight
                    Else
                        oDataRow("Weight") = Math.Round(100 / .Items.Count, 0)
                    End If

                    decFirstIndicatorWeight += Math.Round(100 / .Items.Count, 0)
                    ' Every indicator starts as high-is-good; the user can untick it in the grid.
                    oDataRow("HighIsGood") = True
                    'Add row to otable
                    otable.Rows.Add(oDataRow)
                    oDataRow = Nothing
                Next
            End With

            'Set the DataSource
            With dg3_2_Weight
                oView = New DataView(otable)
                ' New and deleted rows are blocked, so the grid always keeps one row per selected
                ' indicator and only values can be edited.
                oView.AllowNew = False
                oView.AllowDelete = False
                .DataSource = oView
                ' Mono's check-box column starts as if it were editing row 0, unticked, and would
                ' show and write that; ending the edit leaves the row its own value.
                .EndEdit(.TableStyles("tblWeight").GridColumnStyles("HighIsGood"), 0, True)
            End With

        ElseIf meWizardType = WizardType.TransformUnit Then
            Dim oUnitView As DataView
            Dim oRow As DataRowView
            Dim sUnitQuery As String

            sUnitQuery = String.Empty
            ' The unit list query depends on the user's current selection. Its rows are narrowed
            ' to one indicator by the filter below.
            sUnitQuery = goDIQueries.Calculates.GetUnitList(goUserPreference.UserSelection)

            oUnitView = goDIConnection.ExecuteDataTable(sUnitQuery).DefaultView
            'Apply Filter
            oUnitView.RowFilter = "Indicator_NId=" & lv5_1_Selected.Items(0).Tag

            'Create Conversion table
            otable = New DataTable("tblConversion")
            otable.Columns.Add("Unit_NId", Type.GetType("System.String"))
            otable.Columns.Add("Unit", Type.GetType("System.String"))
            otable.Columns.Add("Factor", Type.GetType("System.Single"))

            With lv3_1_Selected
                For Each oRow In oUnitView
                    'Create new row
                    oDataRow = otable.NewRow
                    'fill row 
                    oDataRow("Unit_NId") = oRow("Unit_NId")
                    oDataRow("Unit") = oRow("Unit_Name")
                    ' Every unit starts with a factor of 1 until the user edits it in the grid.
                    oDataRow("Factor") = 1
                    'Add row to otable
                    otable.Rows.Add(oDataRow)
                    oDataRow = Nothing
                Next
            End With

            With dg5_2_Conversion
                oUnitView = New DataView(otable)
                oUnitView.AllowNew = False
                oUnitView.AllowDelete = False
                .DataSource = oUnitView

                ' Column 1 is "Unit", so the text box shows the first matching unit name. If the
                ' filter left no rows, Item(0) throws.
                txt5_2_Unit.Text = CStr(oUnitView.Item(0).Item(1))
                moDESheetInfo.Unit = txt5_2_Unit.Text
            End With

        End If

    End Sub
#End Region
#Region "Fill"
    ''' <summary>
    ''' Fill Composite Index table and summary log
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillCompositeIndexSummaryLog()
        Dim otableWeight As DataTable

        Try 'First set common Calculate Class propeties

            SetBALCalculateCommonProperties()


            Calculate.Step1SelectionDataTable = GetDataTableFromSelection(lv3_1_Selected)
            Calculate.DecimalUpDownControlValue = nud3_3_Decimals.Value
            Calculate.ApplicationWizardType = WizardType.CompositeIndex

            ' ToTable copies the view as currently edited, so the weights and high-is-good ticks
            ' the user changed are what the calculation receives.
            otableWeight = CType(dg3_2_Weight.DataSource, DataView).ToTable
            ' The min and max bounds, the subgroup flag and the chosen subgroup text are passed
            ' along with the weights; mbShowSubgroup is the same flag that decided how indicator
            ' names were built in SetDataGrid.
            Calculate.FillCompositeIndexSummaryLog(otableWeight, nud3_3_Min.Value, nud3_3_Max.Value, mbShowSubgroup, cbo3_3_Subgroup.Text)

        Catch ex As ApplicationException
            MessageBox.Show(ex.Message)
        End Try


    End Sub
#End Region
End Class
