' Runs two calculation steps on this form: a unit-transform summary and a formula the user builds.
' Clicks on lv6_1_Available and on the operator toolbar add text to txt6_1_Formula, but only after
' ValidateFormula approves it. After each change, SetFullFormula rebuilds the readable
' txt6_1_FullFormula and colours the formula by IsValidFormula. Both summary-log methods copy the
' form's choices onto Calculate before calling its fill method. They show any exception in a
' message box instead of rethrowing it.
Imports GaltaRio.Lib.DI_LibBAL.UI.Calculates
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Resources.Constants
Imports GaltaRio.Lib.DI_LibBAL.Resources

Partial Public Class frmCalculates
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ' Need to store the NId from this form for calculation

    Private Sub FillTransformUnitSummaryLog()
        Try
            Dim dt As DataTable
            Dim dv As DataView

            ' Common properties go onto Calculate first, then the values for this step.
            SetBALCalculateCommonProperties()

            Calculate.Step1SelectionDataTable = GetDataTableFromSelection(lv5_1_Selected)

            ' The cast expects the grid's DataSource to be a DataView; any other source type ends
            ' up in the Catch.
            dv = dg5_2_Conversion.DataSource
            dt = dv.ToTable()

            Calculate.DecimalUpDownControlValue = nud5_3_Decimals.Value
            Calculate.FillTransformUnitSummaryLog(txt5_2_Unit.Text, dt)

            ' Let's set subgroup info for indicator definition 
            moDESheetInfo.SubgroupGUID = Calculate.DESheetInformation.SubgroupGUID
            moDESheetInfo.Subgroup = Calculate.DESheetInformation.Subgroup
        Catch objEx As Exception
            ' Errors are written to the console and shown to the user, not rethrown.
            Console.Write(objEx.Message)
            MessageBox.Show(objEx.Message)
        Finally
            ' The cursor is reset even after an error message has been shown.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#Region " Formula Creator "

    Private Sub lv6_1_Available_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv6_1_Available.Click
        ' The text of sub-item 2 of the first selected row is what gets appended, so this assumes
        ' a row is selected.
        If ValidateFormula(lv6_1_Available.SelectedItems(0).SubItems(2).Text) Then
            txt6_1_Formula.Text &= lv6_1_Available.SelectedItems(0).SubItems(2).Text
            SetFullFormula()
        End If
        txt6_1_Formula.Focus()
        ' The TextBox clamps a SelectionStart past the end, so the caret lands after the last
        ' character.
        txt6_1_Formula.SelectionStart = txt6_1_Formula.Text.Length + 1
    End Sub

    Private Sub tb6_1_Operator_ButtonClick(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tb6_1_Operator.ButtonClick

        Dim liCurPos As Integer
        ' A toolbar button without a Tag clears both formula boxes.
        If IsNothing(e.Button.Tag) Then
            txt6_1_Formula.Text = ""
            txt6_1_FullFormula.Text = ""
        Else
            ' A caret at the end becomes -1, which tells ValidateFormula to check the last
            ' character and tells the code below to append.
            If txt6_1_Formula.SelectionStart = txt6_1_Formula.Text.Length Then
                liCurPos = -1
            Else
                liCurPos = txt6_1_Formula.SelectionStart
            End If
            If ValidateFormula(e.Button.Tag.ToString(), liCurPos) Then
                If liCurPos = -1 Then
                    txt6_1_Formula.Text &= " " & e.Button.Tag.ToString & " "
                Else
                    ' The operator is padded with spaces, so "A+B" with the caret at 1 and "*"
                    ' gives "A * +B" if validation passes.
                    txt6_1_Formula.Text = txt6_1_Formula.Text.Substring(0, liCurPos) & " " & e.Button.Tag.ToString & " " & txt6_1_Formula.Text.Substring(liCurPos)
                End If
                SetFullFormula()
            End If
        End If
        txt6_1_Formula.Focus()
        txt6_1_Formula.SelectionStart = txt6_1_Formula.Text.Length
    End Sub

    Private Sub SetFullFormula()
        Dim sOperant() As Char
        Dim iIndicatorPos As Integer

        sOperant = txt6_1_Formula.Text.ToCharArray
        txt6_1_FullFormula.Text = ""
        For liCount As Integer = 0 To sOperant.Length - 1
            ' The character's position in msIdentifierChar is used as the row index in
            ' lv6_1_Available. If msIdentifierChar starts with "AB", then "A+B" becomes "{row0
            ' col0 ~ row0 col1}+{row1 col0 ~ row1 col1}".
            iIndicatorPos = msIdentifierChar.IndexOf(sOperant(liCount))
            If iIndicatorPos = -1 Then
                txt6_1_FullFormula.Text &= sOperant(liCount)
            Else
                txt6_1_FullFormula.Text &= _
                    "{" & _
                    lv6_1_Available.Items(iIndicatorPos).SubItems(0).Text & " ~ " & _
                    lv6_1_Available.Items(iIndicatorPos).SubItems(1).Text & "}"

            End If
        Next
        If IsValidFormula() Then
            txt6_1_Formula.ForeColor = Color.Black
        Else
            txt6_1_Formula.ForeColor = Color.Red
        End If
    End Sub
    Private Function ValidateFormula(ByVal NewString As String, Optional ByVal Index As Integer = -1) As Boolean
        Dim sOperant() As Char
        ' An empty formula accepts any first insertion.
        If txt6_1_Formula.Text.Trim = "" Then Return True
        sOperant = txt6_1_Formula.Text.Trim.ToCharArray
        ' An out-of-range Index is clamped to the last character of the trimmed text.
        If Index = -1 OrElse Index > sOperant.Length - 1 Then Index = sOperant.Length - 1
        Dim OldString As String
        ' The trimmed text starts with a non-space character, so this backward scan always sets
        ' OldString.
        For i = Index To 0 Step -1
            If sOperant(i) <> " " Then
                OldString = sOperant(i)
                Exit For
            End If
        Next
        ' Two operators or two identifier characters may not meet, so "+" next to an existing "-"
        ' is rejected.
        If ("+-*/".IndexOf(NewString) > -1 And "+-*/".IndexOf(OldString) > -1) Or (msIdentifierChar.Contains(NewString) And msIdentifierChar.Contains(OldString)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Spaces are removed before checking, so "( A + B ) * C" is valid while "A(B)", "+A" and "A+"
    ''' are not.
    ''' </summary>
    Private Function IsValidFormula() As Boolean
        Dim sOperant() As Char
        Dim open, close As Integer
        If txt6_1_Formula.Text.Trim = "" Then Return False
        sOperant = txt6_1_Formula.Text.Replace(" ", "").ToCharArray

        For liCount As Integer = 0 To sOperant.Length - 1
            ' The decimal separator comes from the current culture, so either "." or "," may be
            ' allowed.
            If ("+-*/()0123456789" & System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator).IndexOf(sOperant(liCount)) > -1 Or _
                (msIdentifierChar.Contains(sOperant(liCount))) Then
                'OK
            Else
                Return False
            End If

            If liCount = 0 And "+-*/)".IndexOf(sOperant(liCount)) > -1 Then
                Return False
            End If

            If liCount = sOperant.Length - 1 And "+-*/(".IndexOf(sOperant(liCount)) > -1 Then
                Return False
            End If

            ' An opening bracket must be first or follow an operator or another "(".
            If sOperant(liCount) = "(" Then
                open += 1
                If liCount > 0 Then
                    If "+-*/(".IndexOf(sOperant(liCount - 1)) = -1 Then
                        Return False
                    End If

                End If

            End If

            ' A closing bracket must be last or be followed by an operator or another ")".
            If sOperant(liCount) = ")" Then
                close += 1
                If liCount < sOperant.Length - 1 Then
                    If "+-*/)".IndexOf(sOperant(liCount + 1)) = -1 Then
                        Return False
                    End If
                End If
            End If

            If liCount > 0 Then
                If ("+-*/".IndexOf(sOperant(liCount)) > -1 And "+-*/".IndexOf(sOperant(liCount - 1)) > -1) Or (msIdentifierChar.Contains(sOperant(liCount)) And msIdentifierChar.Contains(sOperant(liCount - 1))) Then
                    Return False
                End If
            End If

        Next

        ' Only the totals of opening and closing brackets are compared.
        If open <> close Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub txt6_1_Formula_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt6_1_Formula.KeyUp
        ' Typing refreshes the expanded text and the colour on every key release.
        SetFullFormula()
    End Sub

    Private Sub FillUserDefinedFormulaSummaryLog()
        Try
            ' The wait cursor stays until Finally restores it.
            Me.Cursor = Cursors.WaitCursor
            SetBALCalculateCommonProperties()

            Calculate.Step1SelectionDataTable = GetDataTableFromUserFormulaStep1Selection(lv6_1_Available)

            Calculate.DecimalUpDownControlValue = nud6_2_Decimals.Value
            Calculate.SelectedNids = miSelNId

            ' Calculate receives the readable text, the raw formula and msIdentifierChar together.
            Calculate.FillUserDefinedFormulaSummaryLog(txt6_1_FullFormula.Text, _
                                                       txt6_1_Formula.Text, _
                                                       mbShowSubgroup, _
                                                       cbo6_2_Subgroup.Text, _
                                                       miSelNId2, _
                                                       msIdentifierChar)
        Catch objEx As Exception
            Console.Write(objEx.Message)
            MessageBox.Show(objEx.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

End Class
