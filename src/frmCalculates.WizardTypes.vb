' Switches the calculation form from its list of calculations into a step-by-step wizard for one
' chosen calculation kind. WizardType names each kind, and extra aliases share the same values.
' LoadCalculateWizard records the kind, fixes the step count, resets to the first step and then
' runs the page setup routines. The two structures hold label text and the details of a data-entry
' sheet.
Imports GaltaRio.Lib.DI_LibBAL.LanguagesBAL
Imports GaltaRio.Lib.DI_LibBAL.Utility.TypeConverter
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Utility.SpreadsheetUtility
Imports GaltaRio.Lib.DI_LibBAL.UtilityClasses
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.Connection

Imports GaltaRio.UC

Partial Public Class frmCalculates
    Inherits UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' The aliases below reuse the values 1 to 6, so each alias compares equal to its primary
    ''' member; for example, a Select Case on Percent also matches CombineSubgroups.
    ''' </summary>
    Enum WizardType As Integer
        Percent = 1
        HundredMinus = 2
        CompositeIndex = 3
        SubTotal = 4
        TransformUnit = 5
        UserDefinedFormula = 6
        ' Other names the code uses for the same calculations (by the panel each one drives).
        CombineSubgroups = 1
        MinusIndex = 2
        HundredPercentMinus = 2
        _100Minus = 2
        DivideSubgroup = 2
        NetIndex = 3
        Subtotals = 4
        CountOutput = 5
        MultiFactor = 5
        TransformData = 5
        QuadCalculations = 6
    End Enum

    ''' <summary>
    ''' The trailing underscores and the s prefix let keyword-named labels such as Step, Of and
    ''' Module be used as field names.
    ''' </summary>
    Private Structure LanguageStrings
        Dim AREAID As String
        Dim AREANAME As String
        Dim INDICATOR As String
        Dim SUBGROUP As String
        Dim UNIT As String
        Dim TIME As String
        Dim SOURCE As String
        Dim DATAVALUE As String
        Dim DECIMALPLACES As String
        Dim TOTAL As String
        Dim PERCENT As String
        Dim INDEX As String
        Dim NUMERATOR As String
        Dim DENOMINATOR As String
        Dim FOOTNOTES As String
        Dim sMODULE As String
        Dim DATE_TIME As String
        Dim LOG_FILE_NAME As String
        Dim TARGET As String
        Dim ELEMENT As String
        Dim VAR_WIZARD_NAME As String
        Dim VAR_LOG_NAME As String
        Dim SCALE_MIN As String
        Dim SCALE_MAX As String
        Dim PERCENT_WEIGHT As String
        Dim HIGHISGOOD As String
        Dim CONVERSION_FACTOR As String
        Dim GALTARIO_DATA_ENTRY_SPREADSHEET As String
        Dim SUMMARY As String
        Dim LOG As String
        Dim DATA As String
        Dim IC_CLASS As String
        Dim STEP_ As String
        Dim OF_ As String
    End Structure

    ''' <summary>
    ''' Order matters here: meWizardType and the step counters are set before the setup calls run,
    ''' and mbFormLoad is set last.
    ''' </summary>
    Private Sub LoadCalculateWizard(ByVal WizardType As WizardType)
        pnlCalculate.SendToBack()
        pnlCalculateBottom.SendToBack()
        pnlCalculateBottom.Visible = False

        'Hide calculation panel
        pnlCalculate.Visible = False
        pnlTop.Dock = DockStyle.Top
        DI5_NavBar.Visible = True
        Me.MaximizeBox = True

        meWizardType = WizardType

        DI5_NavBar.SendToBack()

        ' Because of the aliases, NetIndex (3) and MultiFactor (5) also get five steps, while
        ' SubTotal (4) and UserDefinedFormula (6) get four.
        Select Case meWizardType
            Case frmCalculates.WizardType.Percent, frmCalculates.WizardType.CompositeIndex, frmCalculates.WizardType.TransformUnit
                miWizardTotalStep = 5
            Case Else
                miWizardTotalStep = 4
        End Select
        ' Finish stays disabled on entry because the wizard always starts at step 1.
        DI5_NavBar.DisableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.btnFinish)
        miWizardCurrentStep = 1
        mdvPresentationData = goDIDataView.GetPresentationData
        Me.InitializeStatusBar()
        ApplyLanguageSettings()
        LoadImages()
        PageFormatting()
        SetPanels()
        SetSplitters(Me)
        mbFormLoad = True
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Passing Nothing for both sender and arguments means the double-click handler must not
        ' read either of them.
        lstCalculate_DoubleClick(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Need this structure because a simpler approach does not work as coerces everthing to text.
    ''' </summary>
    Public Structure DESheetInfo
        Public SectorName As String
        Public SectorGUID As String
        Public SectorGlobal As String
        Public ClassName As String
        Public ClassGUID As String
        Public ClassGlobal As String
        Public Indicator As String
        Public IndicatorGUID As String
        Public Unit As String
        Public UnitGUID As String
        ''' <summary>
        ''' Subgroup and SubgroupGUID are arrays, so one sheet can carry several subgroups; both
        ''' stay Nothing until they are assigned.
        ''' </summary>
        Public Subgroup() As String
        Public SubgroupGUID() As String
        Public Decimals As Integer
    End Structure
End Class
