' Copies the form's two step selections, decimal count and subgroup text onto the shared Calculate
' object, then has it fill the percent summary log.
Imports GaltaRio.DI_UserInterface.Core.Utilities
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.UI.Ribbon
Imports GaltaRio.Lib.DI_LibDALWrapper

Imports GaltaRio.Lib.DI_LibBAL.WebService.Connection
Imports GaltaRio.Lib.DI_LibBAL.UI.Resources
Imports GaltaRio.Lib.DI_LibBAL.UI.DataGrid
Imports GaltaRio.Lib.DI_LibBAL.UI.Utilities.HelpProviderHelper
Imports GaltaRio.Lib.DI_LibBAL.UI


Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibSDMX
Partial Public Class frmCalculates
	Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    Private Sub FillPercentSummaryLog()
        ' Common properties are set first, before the step-specific values below.
        SetBALCalculateCommonProperties()
        Calculate.Step1SelectionDataTable = GetDataTableFromSelection(lv1_1_Selected)
        Calculate.Step2SelectionDataTable = GetDataTableFromSelection(lv1_2_Selected)
        Calculate.DecimalUpDownControlValue = nud1_3_Decimals.Value
        ' Called only after the properties above are assigned; the subgroup is passed as the combo
        ' box's displayed text.
        Calculate.FillPercentSummaryLog(cbo1_3_Subgroup.Text)
    End Sub
End Class
