Imports System.Collections.Specialized
Imports System.Globalization
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.Lib.DI_LibBAL.UI.Calculates

    ''' <summary>
    ''' The calculations of the Calculate wizard: each one computes new data values from the
    ''' selected data, writes them with a summary into the log workbook (TempLogFilePath) and then
    ''' into the data-entry sheet (TempDESFilePath) of the new indicator.
    ''' </summary>
    Public Class Calculates

        ''' <summary>The calculation; the values are the wizard's own numbers 1 to 6.</summary>
        Public Enum WizardType
            Percent = 1
            _100Minus = 2
            CompositeIndex = 3
            PopulationSummary = 4
            TransformUnit = 5
            UserDefinedFormula = 6
        End Enum

        ''' <summary>Identity of the indicator the calculation creates.</summary>
        Public Class DESheetInfo
            Public Indicator As String
            Public IndicatorGUID As String
            Public Unit As String
            Public UnitGUID As String
            Public Subgroup() As String
            Public SubgroupGUID() As String
            Public SectorName As String
            Public SectorGUID As String
            Public ClassName As String
            Public ClassGUID As String
        End Class

#Region "Events"

        ''' <summary>The log workbook is written; it is shown in the named panel.</summary>
        Public Event CalculteStepCompleted(ByVal ParentPanelName As String)

        ''' <summary>The data-entry sheet is written; it is shown in the named panel.</summary>
        Public Event FillDESheetDataCompleted(ByVal ParentPanelName As String)

        Public Event Step2_3Completed()
        Public Event Step3_4Completed()
        Public Event Step4Completed()
        Public Event SetStep3IndicatorAndUnit(ByVal indicator As String, ByVal unit As String)
        Public Event SetProgress(ByVal value As Integer)
        Public Event HideProgBar()
        Public Event SetCursorType(ByVal IsDefault As Boolean)

#End Region

#Region "Properties"

        Public Property PresentationData As DataView
        Public Property DBConnection As DIConnection
        Public Property DBQueries As DIQueries
        Public Property LogFilePath As String
        Public Property TempLogFilePath As String
        Public Property DESFilePath As String
        Public Property TempDESFilePath As String
        Public Property LangFilePath As String
        Public Property FontName As String
        Public Property FontSize As Single
        Public Property TitleFontSize As Integer
        Public Property ApplicationWizardType As WizardType
        Public Property Step1SelectionDataTable As DataTable
        Public Property Step2SelectionDataTable As DataTable

        ''' <summary>Decimal places of the computed values; updated from the log workbook.</summary>
        Public Property DecimalUpDownControlValue As Decimal

        ''' <summary>Operands of the user-defined formula ("indicator_subgroup" NIds).</summary>
        Public Property SelectedNids As ArrayList

        ''' <summary>Classification type (0 to 6) of the new indicator.</summary>
        Public Property SelectedClassificationIndex As Integer

        Public ReadOnly Property DESheetInformation As New DESheetInfo()

        ''' <summary>Last data row written to the data-entry sheet.</summary>
        Public ReadOnly Property DESLastDataRowIndex As Integer

#End Region

#Region "Calculations"

        Public Sub FillPercentSummaryLog(ByVal subgroupText As String)
            Throw New NotImplementedException()
        End Sub

        Public Sub Fill100MinusSummaryLog()
            Throw New NotImplementedException()
        End Sub

        Public Sub FillCompositeIndexSummaryLog(ByVal weights As DataTable, ByVal minimum As Decimal, ByVal maximum As Decimal, ByVal showSubgroup As Boolean, ByVal subgroupText As String)
            Throw New NotImplementedException()
        End Sub

        Public Sub FillSubtotalSummaryLog(ByVal userPreference As Global.GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference, ByVal lastAreaLevel As Integer, ByVal areaLevels As DataTable)
            Throw New NotImplementedException()
        End Sub

        Public Sub FillTransformUnitSummaryLog(ByVal targetUnit As String, ByVal conversion As DataTable)
            Throw New NotImplementedException()
        End Sub

        Public Sub FillUserDefinedFormulaSummaryLog(ByVal fullFormula As String, ByVal formula As String, ByVal showSubgroup As Boolean, ByVal subgroupText As String, ByVal operandIndexes As ArrayList, ByVal identifierChars As StringCollection)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Writes the computed values into the data-entry sheet.</summary>
        Public Sub FillDESheetData(ByVal parentPanelName As String)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Reads the (possibly edited) computed values and decimals back from the log workbook.</summary>
        Public Sub GetDESheetDataFromSummarySheet(ByVal userCulture As CultureInfo)
            Throw New NotImplementedException()
        End Sub

#End Region

    End Class

End Namespace
