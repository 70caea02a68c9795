' Checks each step of a multi-type calculation wizard before navigation moves on, and copies the
' user's choices into the shared moDESheetInfo record. NavigationValidation branches on
' meWizardType and then on miWizardCurrentStep. Selection steps compare a key with msPrevSelId, so
' sector, class and IUS setup reruns only when the selection changes. Classification steps call
' ValidateForIC_IUS and then SetDESheetICGuid and SetDESheetIUSGuid. Summary steps read the log
' back through GetDESheetDataFromSummarySheet and close any open Excel workbook. SetDESheetICGuid
' reads the selected tree node without checking it, so it must run only after ValidateForIC_IUS
' has passed.
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.UI.Calculates
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports System.Runtime.InteropServices.Marshal
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibDAL.Structure
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports GaltaRio.UC.DI_UCMessageBoxControl

Partial Public Class frmCalculates
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region " Variables "

#End Region

#Region " Controls "

#End Region

    ''' <summary>
    ''' Returns True when the current step may be left. Otherwise it returns False after showing a
    ''' message and focusing the control at fault. iJumpStep defaults to -1; on summary steps the
    ''' log is rebuilt only when iJumpStep is neither -1 nor the current step number. Passing steps
    ''' also write into moDESheetInfo and msPrevSelId, so a successful call has side effects too.
    ''' </summary>
    Private Function NavigationValidation(Optional ByVal iJumpStep As Integer = -1) As Boolean
        Dim bValidation As Boolean = True

        Select Case meWizardType
            Case WizardType.Percent
                Select Case miWizardCurrentStep
                    Case 1   ' 1st Step

                        If lv1_1_Selected.Items.Count = 0 Then
                            MessageBoxControl.ShowMsg(DIMessage.Calc_SelectDataFields, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
                            lv1_1_Selected.Focus()
                            bValidation = False
                        Else
                            ' GetSelId yields a key for the current selection. Comparing it with
                            ' msPrevSelId makes SetSectorClassIUS run only on the first pass or
                            ' after the selection changes, and storing the key afterwards marks it
                            ' as handled. msPrevSelId is one field shared by every wizard type.
                            Dim sSelID As String = GetSelId()
                            If msPrevSelId <> sSelID Then
                                SetSectorClassIUS()
                                msPrevSelId = sSelID
                            End If
                        End If

                    Case 2    ' 2nd Step

                        If lv1_2_Selected.Items.Count = 0 Then
                            MessageBoxControl.ShowMsg(DIMessage.Calc_SelectDataFields, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
                            lv1_2_Selected.Focus()
                            bValidation = False

                        Else

                        End If

                    Case 3    ' 3rd Step
                        ' ValidateForIC_IUS has already shown its own message and set focus, so
                        ' only the result is recorded here. On success, the selected tree node and
                        ' the indicator, unit and subgroup text become sector, class and GUID
                        ' entries of moDESheetInfo.
                        If Not ValidateForIC_IUS(tv1_3_IC, cbo1_3_Indicator, txt1_3_Unit, cbo1_3_Subgroup) Then
                            bValidation = False
                            Exit Select
                        Else
                            SetDESheetICGuid(tv1_3_IC)
                            SetDESheetIUSGuid(cbo1_3_Indicator.Text, txt1_3_Unit.Text, cbo1_3_Subgroup.Text)
                        End If

                    Case 4     '4th step

                        ' Not binds looser than =, so this reads as iJumpStep <> -1 And iJumpStep
                        ' <> miWizardCurrentStep. Example: at step 4, a call with iJumpStep 5
                        ' refills the percent summary log, while iJumpStep -1 or 4 leaves the
                        ' existing log as it is.
                        If Not iJumpStep = -1 And Not iJumpStep = miWizardCurrentStep Then
                            FillPercentSummaryLog()
                        End If
                        ' The DE sheet data is read back on every call, whether or not the log was
                        ' just refilled. The workbook is then closed only when both goExcel and
                        ' its ExcelApp exist, so a missing Excel instance is skipped rather than
                        ' dereferenced.
                        GetDESheetDataFromSummarySheet()
                        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                            goExcel.CloseWorkbook()
                        End If

                    Case 5       'fifth step

                        ' Leaving the last percent step also closes the workbook, behind the same
                        ' two Nothing checks as the summary step.
                        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                            goExcel.CloseWorkbook()
                        End If

                End Select

            Case WizardType.HundredPercentMinus
                Select Case miWizardCurrentStep
                    Case 1     '1st Step

                        If lv2_1_Selected.Items.Count = 0 Then
                            MessageBoxControl.ShowMsg(DIMessage.Calc_SelectDataFields, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
                            lv2_1_Selected.Focus()
                            bValidation = False

                        Else
                            Dim sSelID As String = GetSelId()
                            If msPrevSelId <> sSelID Then
                                SetSectorClassIUS()
                                msPrevSelId = sSelID
                            End If
                        End If

                    Case 2     '2nd Step
                        ' The 100-minus type passes no subgroup control, so ValidateForIC_IUS
                        ' skips the subgroup check and SetDESheetIUSGuid leaves the stored
                        ' subgroup as it was.
                        If Not ValidateForIC_IUS(tv2_2_IC, cbo2_2_Indicator, txt2_2_Unit) Then
                            bValidation = False
                        Else
                            SetDESheetICGuid(tv2_2_IC)
                            SetDESheetIUSGuid(cbo2_2_Indicator.Text, txt2_2_Unit.Text)
                        End If

                    Case 3     'Third Step

                        If Not iJumpStep = -1 And Not iJumpStep = miWizardCurrentStep Then
                            Fill100MinusSummaryLog()
                        End If
                        GetDESheetDataFromSummarySheet()
                        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                            goExcel.CloseWorkbook()
                        End If

                    Case 4      '4th Step
                        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                            goExcel.CloseWorkbook()
                        End If
                End Select

            Case WizardType.CompositeIndex
                Select Case miWizardCurrentStep
                    Case 1  '1st Step

                        If lv3_1_Selected.Items.Count = 0 Then
                            MessageBoxControl.ShowMsg(DIMessage.Calc_SelectDataFields, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
                            lv3_1_Selected.Focus()
                            bValidation = False

                        Else
                            Dim sSelID As String = GetSelId()
                            If msPrevSelId <> sSelID Then
                                ' Composite index, like transform unit, also calls SetDataGrid
                                ' when the selection key changes, ahead of SetSectorClassIUS.
                                SetDataGrid()
                                SetSectorClassIUS()
                                msPrevSelId = sSelID

                            End If
                        End If

                    Case 2 ' 2nd Step
                        ' Check for designated weight
                        Dim iWeightTotal As Integer
                        Dim odrvRow As DataRowView
                        ' Sums the Weight column over every row of the grid's DataView; the
                        ' designated weights must total exactly 100. Example: 40, 35 and 25 give
                        ' 100 and pass, while 40, 35 and 20 give 95 and show the invalid-weight
                        ' message. An empty grid totals 0 and also fails.
                        Dim odvDataGrid As DataView = dg3_2_Weight.DataSource
                        For Each odrvRow In odvDataGrid
                            iWeightTotal += odrvRow("Weight")
                        Next
                        odrvRow = Nothing
                        ' Empty the dataview
                        odvDataGrid = Nothing
                        If iWeightTotal <> 100 Then
                            MessageBoxControl.ShowMsg(DIMessage.Calc_InvalidDesignatedWeight, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
                            bValidation = False
                        Else

                        End If

                    Case 3     '3rd step

                        If Not ValidateForIC_IUS(tv3_3_IC, cbo3_3_Indicator, txt3_3_Unit, cbo3_3_Subgroup) Then
                            bValidation = False
                            Exit Select
                        Else
                            SetDESheetICGuid(tv3_3_IC)
                            SetDESheetIUSGuid(cbo3_3_Indicator.Text, txt3_3_Unit.Text, cbo3_3_Subgroup.Text)
                        End If

                    Case 4      '4th Step

                        If Not iJumpStep = -1 And Not iJumpStep = miWizardCurrentStep Then
                            FillCompositeIndexSummaryLog()
                        End If
                        GetDESheetDataFromSummarySheet()
                        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                            goExcel.CloseWorkbook()
                        End If

                    Case 5       'fifth step
                        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                            goExcel.CloseWorkbook()
                        End If

                End Select

            Case WizardType.Subtotals
                Select Case miWizardCurrentStep
                    Case 1     '1st step
                        If lv4_1_Selected.Items.Count = 0 Then
                            MessageBoxControl.ShowMsg(DIMessage.Calc_SelectDataFields, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
                            lv4_1_Selected.Focus()
                            bValidation = False
                        Else
                            Dim sSelID As String = GetSelId()
                            If msPrevSelId <> sSelID Then
                                SetSectorClassIUS()
                                ' Re-resolves the indicator and unit GUIDs from the names
                                ' moDESheetInfo holds after SetSectorClassIUS has run. No subgroup
                                ' is passed, so that entry stays untouched. Only then are the
                                ' levels built by SetLevels.
                                SetDESheetIUSGuid(moDESheetInfo.Indicator, moDESheetInfo.Unit)
                                SetLevels()
                                msPrevSelId = sSelID
                            End If
                        End If

                    Case 2    '2nd step
                        Dim iCnt As Integer
                        Dim bSelection As Boolean
                        ' At least one level must be checked, and the loop stops at the first
                        ' checked item. When none is checked, the first item is selected if the
                        ' list is not empty, and then the list takes focus.
                        For iCnt = 0 To lv4_2_Level.Items.Count - 1
                            If lv4_2_Level.Items(iCnt).Checked Then
                                bSelection = True
                                Exit For
                            End If
                        Next
                        If Not bSelection Then
                            MessageBoxControl.ShowMsg(DIMessage.Calc_SelectDataFields, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
                            If lv4_2_Level.Items.Count > 0 Then
                                lv4_2_Level.Items(0).Selected = True
                            End If
                            lv4_2_Level.Focus()
                            bValidation = False
                        Else

                        End If

                    Case 3    '3rd step
                        If Not iJumpStep = -1 And Not iJumpStep = miWizardCurrentStep Then
                            FillSubtotalSummaryLog()
                        End If
                        GetDESheetDataFromSummarySheet()
                        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                            goExcel.CloseWorkbook()
                        End If

                    Case 4       '4th step
                        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                            goExcel.CloseWorkbook()
                        End If

                End Select


            Case WizardType.TransformUnit
                Select Case miWizardCurrentStep
                    Case 1     '1st Step
                        If lv5_1_Selected.Items.Count = 0 Then
                            MessageBoxControl.ShowMsg(DIMessage.Calc_SelectDataFields, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
                            lv5_1_Selected.Focus()
                            bValidation = False
                        Else
                            Dim sSelID As String = GetSelId()
                            If msPrevSelId <> sSelID Then
                                SetDataGrid()
                                SetSectorClassIUS()
                                msPrevSelId = sSelID
                            End If

                        End If

                    Case 2     '2nd Step
                        If txt5_2_Unit.Text.Trim = "" Then
                            MessageBoxControl.ShowMsg(DIMessage.Calc_SelectDataFields, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
                            txt5_2_Unit.Focus()
                            bValidation = False
                        Else
                            ' The new unit typed here is copied into the step 3 unit box.
                            ' ValidateForIC_IUS and SetDESheetIUSGuid read that box on the next
                            ' step.
                            txt5_3_Unit.Text = txt5_2_Unit.Text
                        End If

                    Case 3     '3rd Step

                        If Not ValidateForIC_IUS(tv5_3_IC, cbo5_3_Indicator, txt5_3_Unit) Then
                            bValidation = False
                            Exit Select
                        Else
                            SetDESheetICGuid(tv5_3_IC)
                            SetDESheetIUSGuid(cbo5_3_Indicator.Text, txt5_3_Unit.Text)
                        End If

                        If cbo5_3_Indicator.Text.Trim() = "" Then
                            MessageBoxControl.ShowMsg(DIMessage.Calc_SelectDataFields, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
                            cbo5_3_Indicator.Focus()
                            bValidation = False
                        Else

                        End If

                    Case 4   '4th Step
                        If Not iJumpStep = -1 And Not iJumpStep = miWizardCurrentStep Then
                            FillTransformUnitSummaryLog()
                        End If
                        GetDESheetDataFromSummarySheet()
                        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                            goExcel.CloseWorkbook()
                        End If

                    Case 5     'fifth step
                        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                            goExcel.CloseWorkbook()
                        End If
                End Select

            Case WizardType.UserDefinedFormula
                Select Case miWizardCurrentStep
                    Case 1     'first step
                        'Check empty Formula
                        If IsValidFormula() Then
                            ' For the formula type, the formula text itself serves as the change
                            ' key in msPrevSelId. Editing the formula reruns SetSectorClassIUS,
                            ' while an unchanged formula does not.
                            Dim sFormula As String = txt6_1_Formula.Text
                            If msPrevSelId <> sFormula Then
                                SetSectorClassIUS()
                                msPrevSelId = sFormula
                            End If
                        Else
                            MessageBoxControl.ShowMsg(DIMessage.Calc_NoValidFormula, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
                            txt6_1_Formula.Focus()
                            bValidation = False
                        End If

                    Case 2     'second step
                        If Not ValidateForIC_IUS(tv6_2_IC, cbo6_2_Indicator, txt6_2_Unit, cbo6_2_Subgroup) Then
                            bValidation = False
                            Exit Select
                        Else
                            SetDESheetICGuid(tv6_2_IC)
                            SetDESheetIUSGuid(cbo6_2_Indicator.Text, txt6_2_Unit.Text, cbo6_2_Subgroup.Text)
                        End If

                    Case 3   'third step
                        If Not iJumpStep = -1 And Not iJumpStep = miWizardCurrentStep Then
                            FillUserDefinedFormulaSummaryLog()
                        End If
                        GetDESheetDataFromSummarySheet()
                        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                            goExcel.CloseWorkbook()
                        End If

                    Case 4       'fourth step
                        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                            goExcel.CloseWorkbook()
                        End If
                End Select


        End Select

        ' Assigning to the function name returns the flag. Every path that did not clear it
        ' returns True, including steps without checks and step numbers not listed for a type.
        NavigationValidation = bValidation

    End Function
    ''' <summary>
    ''' Checks, in order, that a tree node is selected, that it has no child nodes at any depth, and
    ''' that it has a parent. It then checks that the indicator and unit text are not blank after
    ''' trimming and, when a subgroup combo is passed, that its text is not blank. The first failing
    ''' check shows its message, focuses that control and returns False, so only one problem is
    ''' reported per call. A root node with no children fails the parent check.
    ''' </summary>
    Private Function ValidateForIC_IUS(ByVal tvIC As TreeView, ByVal cboIndicator As ComboBox, ByVal txtUnit As TextBox, Optional ByVal cboSubgroup As ComboBox = Nothing) As Boolean
        If IsNothing(tvIC.SelectedNode) Then
            MessageBoxControl.ShowMsg(DIMessage.Calc_SelectDataFields, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
            tvIC.Focus()
            Return False
        End If

        ' GetNodeCount(True) counts the whole subtree, so any descendant at all makes the node an
        ' invalid choice.
        If tvIC.SelectedNode.GetNodeCount(True) > 0 Then
            MessageBoxControl.ShowMsg(DIMessage.Calc_SelectIC, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
            tvIC.Focus()
            Return False
        End If

        If IsNothing(tvIC.SelectedNode.Parent) Then
            MessageBoxControl.ShowMsg(DIMessage.Calc_SelectIC, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
            tvIC.Focus()
            Return False
        End If

        If cboIndicator.Text.Trim() = "" Then
            MessageBoxControl.ShowMsg(DIMessage.Calc_SelectDataFields, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
            cboIndicator.Focus()
            Return False
        End If
        If txtUnit.Text.Trim() = "" Then
            MessageBoxControl.ShowMsg(DIMessage.Calc_SelectDataFields, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
            txtUnit.Focus()
            Return False
        End If

        If Not IsNothing(cboSubgroup) Then
            If cboSubgroup.Text.Trim() = "" Then
                MessageBoxControl.ShowMsg(DIMessage.Calc_SelectDataFields, Msg_IconType.MsgIcon_Information, Msg_ButtonType.Msg_OK)
                cboSubgroup.Focus()
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Fills the sector and class fields of moDESheetInfo from the selected node and its ancestors.
    ''' It splits FullPath on "{}" and takes each node's GUID from the second comma-separated field
    ''' of its Tag. Index 0 of the path is never read; index 1 is the sector, and deeper indices are
    ''' classes joined outermost first with "{}". Example: path "R{}S{}C1{}C2" visits C2, then C1,
    ''' then S. That gives ClassName "C1{}C2" with matching ClassGUID and ClassGlobal, and
    ''' SectorName "S".
    ''' </summary>
    Private Function SetDESheetICGuid(ByVal tvClassification As TreeView)
        Dim aFullPath() As String = Split(tvClassification.SelectedNode.FullPath, "{}")
        Dim nodNode As TreeNode

        nodNode = tvClassification.SelectedNode

        ' Clearing first stops values from an earlier selection surviving. When the selected node
        ' sits directly under the root, the path has two parts, so only the sector is set and the
        ' class fields stay empty.
        moDESheetInfo.SectorGUID = ""
        moDESheetInfo.SectorName = ""
        moDESheetInfo.SectorGlobal = ""
        moDESheetInfo.ClassGUID = ""
        moDESheetInfo.ClassName = ""
        moDESheetInfo.ClassGlobal = ""

        Dim iCnt As Integer
        ' Walks from the selected node upward, so each pass prepends to the class strings. nodNode
        ' moves to its parent only in the class branch, which keeps it at the same depth as
        ' aFullPath(iCnt) when the sector is reached.
        For iCnt = aFullPath.Length - 1 To 1 Step -1

            If iCnt = 1 Then
                moDESheetInfo.SectorGUID = nodNode.Tag.ToString.Split(","c)(1)
                moDESheetInfo.SectorName = aFullPath(iCnt)
                ' A node counts as global ("1") when its ForeColor equals the global colour from
                ' the user preferences, and as "0" otherwise.
                moDESheetInfo.SectorGlobal = IIf(System.Drawing.ColorTranslator.FromHtml(goUserPreference.General.GlobalColor).Equals(nodNode.ForeColor), "1", "0")

            Else
                moDESheetInfo.ClassGUID = CStr(nodNode.Tag.ToString.Split(","c)(1)) & IIf(moDESheetInfo.ClassGUID = "", "", "{}" & moDESheetInfo.ClassGUID)
                moDESheetInfo.ClassName = CStr(aFullPath(iCnt)) & IIf(moDESheetInfo.ClassName = "", "", "{}" & moDESheetInfo.ClassName)
                moDESheetInfo.ClassGlobal = IIf(System.Drawing.ColorTranslator.FromHtml(goUserPreference.General.GlobalColor).Equals(nodNode.ForeColor), "1", "0") & IIf(moDESheetInfo.ClassGlobal = "", "", "{}" & moDESheetInfo.ClassGlobal)
                nodNode = nodNode.Parent

            End If
        Next
        nodNode = Nothing
    End Function

    ''' <summary>
    ''' Each non-empty argument is stored in moDESheetInfo and looked up by name, and the first
    ''' matching row supplies its GUID. A name with no match gets a new value from Guid.NewGuid, so
    ''' an unknown name receives a different GUID on each call. Empty arguments leave their fields
    ''' unchanged, which lets callers update only the indicator and unit.
    ''' </summary>
    Private Function SetDESheetIUSGuid(Optional ByVal sIndicator As String = "", Optional ByVal sUnit As String = "", Optional ByVal sSubgroup As String = "")
        Dim sSQL As String = String.Empty
        Dim odv As DataView

        If sIndicator <> "" Then
            moDESheetInfo.Indicator = sIndicator
            ' The stored name goes through RemoveQuotes and DICommon.EscapeWildcardChar and is
            ' then wrapped in single quotes to form the filter value for the name query.
            sSQL = goDIQueries.Indicators.GetIndicator(FilterFieldType.Name, "'" & DICommon.EscapeWildcardChar(RemoveQuotes(moDESheetInfo.Indicator)) & "'", FieldSelection.Minimum)
            odv = goDIConnection.ExecuteDataTable(sSQL).DefaultView
            If Not IsNothing(odv) AndAlso odv.Count > 0 Then
                moDESheetInfo.IndicatorGUID = CStr(odv(0).Item("Indicator_GId"))
            Else
                moDESheetInfo.IndicatorGUID = System.Guid.NewGuid.ToString
            End If
        End If
        If sUnit <> "" Then
            moDESheetInfo.Unit = sUnit
            sSQL = goDIQueries.Unit.GetUnit(FilterFieldType.Name, "'" & DICommon.EscapeWildcardChar(RemoveQuotes(moDESheetInfo.Unit)) & "'")
            odv = goDIConnection.ExecuteDataTable(sSQL).DefaultView
            If Not IsNothing(odv) AndAlso odv.Count > 0 Then
                moDESheetInfo.UnitGUID = CStr(odv(0).Item("Unit_GId"))
            Else
                moDESheetInfo.UnitGUID = System.Guid.NewGuid.ToString
            End If
        End If

        If sSubgroup <> "" Then
            ' The subgroup name and GUID are written to element 0 of their arrays, so those arrays
            ' must already hold at least one element.
            moDESheetInfo.Subgroup(0) = sSubgroup
            sSQL = goDIQueries.Subgroup.GetSubgroupVals(FilterFieldType.Name, "'" & DICommon.EscapeWildcardChar(RemoveQuotes(moDESheetInfo.Subgroup(0))) & "'")
            odv = goDIConnection.ExecuteDataTable(sSQL).DefaultView
            If Not IsNothing(odv) AndAlso odv.Count > 0 Then
                moDESheetInfo.SubgroupGUID(0) = CStr(odv(0).Item("Subgroup_Val_GId"))
            Else
                moDESheetInfo.SubgroupGUID(0) = System.Guid.NewGuid.ToString
            End If
        End If

        odv = Nothing

    End Function

    ''' <summary>
    ''' Brings the DE sheet data in line with the log shown to the user. Calculate reads the data
    ''' back using _OriginalCulture. The decimal-places control of the current wizard type is then
    ''' reset from Calculate.DecimalUpDownControlValue, so the user's choice is restored rather than
    ''' lost on stepping back. Composite index and subtotals have no such control here. Any
    ''' exception in these steps is caught and dropped, so navigation carries on.
    ''' </summary>
    Private Sub GetDESheetDataFromSummarySheet()
        Try
            ' The log shown in the sheet view may have been edited there; it is read back from its file.
            If Not IsNothing(moSpreadsheet.ActiveWorkbook) Then moSpreadsheet.ActiveWorkbook.Save()
            Calculate.GetDESheetDataFromSummarySheet(_OriginalCulture)
            '1528:DI - Calculate - while going back in succession at 1.4.3 User Decimal point changes to 0
            Select Case meWizardType
                Case WizardType.Percent
                    ' NumericUpDown throws when Value falls outside Minimum to Maximum. Such an
                    ' exception ends up in the handler below, and the control keeps its previous
                    ' value.
                    Me.nud1_3_Decimals.Value = Calculate.DecimalUpDownControlValue
                Case WizardType.HundredPercentMinus
                    Me.nud2_2_Decimals.Value = Calculate.DecimalUpDownControlValue
                Case WizardType.CompositeIndex
                Case WizardType.Subtotals
                Case WizardType.TransformUnit
                    Me.nud5_3_Decimals.Value = Calculate.DecimalUpDownControlValue
                Case WizardType.UserDefinedFormula
                    Me.nud6_2_Decimals.Value = Calculate.DecimalUpDownControlValue
            End Select
        Catch ex As Exception

        End Try
    End Sub

End Class
