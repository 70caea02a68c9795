Imports System.Reflection
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports Xunit

Namespace Calculations

    ''' <summary>The Calculate dialog as the data view's Calculates button opens it (frmData), on the sample's enrolment and mortality data.</summary>
    Public Class CalculateWizardTests

        <Fact>
        Public Sub EachCalculationOpensOnItsOwnPanels()
            ' Program.Start sets up the shared globals, such as goUserPreference, that are read on
            ' the next line.
            Program.Start()
            ' The user selection lives on the global preference that other tests also read, so it
            ' is kept here and put back in Finally.
            Dim oSaved As UserSelection = [Global].goUserPreference.UserSelection
            Dim oPreference = NewPreference("7,4", "1,2,3,4")
            [Global].goUserPreference.UserSelection = oPreference.UserSelection
            ' frmCalculates takes its data from the global data view, so that view has to be set
            ' before the form is created.
            [Global].goDIDataView = NewDataView(oPreference)
            Try
                ' iType 1 to 6 follows the list order asserted below, so iType - 1 is both the
                ' list index and the index into the six Available list views.
                For iType As Integer = 1 To 6
                    Using oForm As New frmCalculates()
                        oForm.Show()
                        Dim sNames As String() = oForm.lstCalculate.Items.Cast(Of DataRowView)().Select(Function(r) CStr(r("Name"))).ToArray()
                        Assert.Equal({"Percent", "100 Minus", "Composite Index", "Subtotal", "Transform Unit", "User Defined Formula"}, sNames)
                        oForm.lstCalculate.SelectedIndex = iType - 1
                        ' OK leaves the type list and opens the first panel of the chosen
                        ' calculation, which the Available list and the caption then show.
                        oForm.btnOk.PerformClick()
                        Dim oAvailable As ListView = {oForm.lv1_1_Available, oForm.lv2_1_Available, oForm.lv3_1_Available, oForm.lv4_1_Available, oForm.lv5_1_Available, oForm.lv6_1_Available}(iType - 1)
                        ' With subgroups (percent, composite, formula) enrolment and mortality total, else the two indicators.
                        Assert.Equal(2, oAvailable.Items.Count)
                        ' For example, iType 3 expects the caption to start with "Composite Index
                        ' - ".
                        Assert.StartsWith(sNames(iType - 1) & " - ", oForm.Text)
                    End Using
                Next
            Finally
                [Global].goUserPreference.UserSelection = oSaved
            End Try
        End Sub

        <Fact>
        Public Sub FormulaTakesAnOperatorAtTheCaretBeforeItsLastSpace()
            Program.Start()
            Dim oSaved As UserSelection = [Global].goUserPreference.UserSelection
            Dim oPreference = NewPreference("7,4", "1,2,3,4")
            [Global].goUserPreference.UserSelection = oPreference.UserSelection
            [Global].goDIDataView = NewDataView(oPreference)
            Try
                Using oForm As New frmCalculates()
                    oForm.Show()
                    ' Index 5 is "User Defined Formula", the sixth name in the list checked by the
                    ' other test.
                    oForm.lstCalculate.SelectedIndex = 5
                    oForm.btnOk.PerformClick()
                    ' "A - " as the minus button leaves it, the caret put back before the last space.
                    oForm.txt6_1_Formula.Text = "A - "
                    ' Caret 3 sits between the "-" and the trailing space.
                    oForm.txt6_1_Formula.SelectionStart = 3
                    ' ToolBar.OnButtonClick is protected, so it is called by reflection to raise
                    ' ButtonClick for the start-bracket button, as a real click would.
                    GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oForm.tb6_1_Operator, {New ToolBarButtonClickEventArgs(oForm.tbbStartBracket)})
                    ' The expected text is " ( " inserted at the caret: "A -" + " ( " + " " gives
                    ' "A - (  ".
                    Assert.Equal("A - (  ", oForm.txt6_1_Formula.Text)
                End Using
            Finally
                [Global].goUserPreference.UserSelection = oSaved
            End Try
        End Sub

    End Class

End Namespace
