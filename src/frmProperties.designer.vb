Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.UC.DI_UCXPControl
Imports GaltaRio.UC
Partial Class frmProperties
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    Private Const IMG_UNCHECKED As Integer = 0
    Private Const IMG_CHECKED As Integer = 1
    Private Const IMG_SEMICHECKED As Integer = 2
    Private moToolTip As System.Windows.Forms.ToolTip
    Private mbFormLoaded As Boolean
    Private CompareTempUserPreference As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference
    Private SelectedICs As Integer = -1
    Private DefaultICType As Integer = -1
    Private TempDataview As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference(gsLanguageFilePath)
    Private miData_Value_Alignment As [Global].Alignment = [Global].Alignment.Right
    Private msTrees As Integer
    Private msDataViewCols As String = ""
    Private ActivateCheckedEvent As Boolean = False
    Private mbAppRestart As Boolean
    Private mbRestartApp As Boolean
    Private FieldTag As String = String.Empty
    Private SoundTrack As String = goUserPreference.Sound.SoundFile
    Private mbSoundMute As Boolean = goUserPreference.Sound.Mute

    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
        Me.Mirrored = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ilCheckBoxes As System.Windows.Forms.ImageList
    Friend WithEvents Tabs As GaltaRio.UC.DI_UCRTLControl.RTLTabControl
    Friend WithEvents tbGeneral As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents tbLanguage As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents tbSound As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents tbIndicator As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents bntSoundsBrowse As System.Windows.Forms.Button
    Friend WithEvents cmbSounds As System.Windows.Forms.ComboBox
    Friend WithEvents lblFontSize As System.Windows.Forms.Label
    Friend WithEvents lblFontStyle As System.Windows.Forms.Label
    Friend WithEvents lblFontName As System.Windows.Forms.Label
    Friend WithEvents cmbFontStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFontName As System.Windows.Forms.ComboBox
    Friend WithEvents lblLanguageName As System.Windows.Forms.Label
    Friend WithEvents cmbLanguages As System.Windows.Forms.ComboBox
    Friend WithEvents chkConvention As System.Windows.Forms.CheckBox
    Friend WithEvents optConvention As System.Windows.Forms.RadioButton
    Friend WithEvents chkInstitution As System.Windows.Forms.CheckBox
    Friend WithEvents optInstitution As System.Windows.Forms.RadioButton
    Friend WithEvents chkSource As System.Windows.Forms.CheckBox
    Friend WithEvents optSource As System.Windows.Forms.RadioButton
    Friend WithEvents chkTheme As System.Windows.Forms.CheckBox
    Friend WithEvents optTheme As System.Windows.Forms.RadioButton
    Friend WithEvents chkCF As System.Windows.Forms.CheckBox
    Friend WithEvents optCF As System.Windows.Forms.RadioButton
    Friend WithEvents chkGoal As System.Windows.Forms.CheckBox
    Friend WithEvents optGoal As System.Windows.Forms.RadioButton
    Friend WithEvents chkSector As System.Windows.Forms.CheckBox
    Friend WithEvents optSector As System.Windows.Forms.RadioButton
    Friend WithEvents pnlTvwSelection As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblProductPath As System.Windows.Forms.Label
    Friend WithEvents txtProductPath As System.Windows.Forms.TextBox
    Friend WithEvents lblProductName As System.Windows.Forms.Label
    Friend WithEvents txtProductName As System.Windows.Forms.TextBox
    Friend WithEvents lblGlobalColor As System.Windows.Forms.Label
    Friend WithEvents chkGlobalColor As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoSelectFilter As System.Windows.Forms.CheckBox
    Friend WithEvents lblSelectIndicatorsBy As System.Windows.Forms.Label
    Friend WithEvents chkShowIUS As System.Windows.Forms.CheckBox
    Friend WithEvents lblColumnArrangement As System.Windows.Forms.Label
    Friend WithEvents lblSortSep As System.Windows.Forms.Label
    Friend WithEvents spltSort As GaltaRio.UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnlDataView As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlDVSel As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlDVSelTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlDVAvl As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlDVAvlTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents tbMap As System.Windows.Forms.TabPage
    Friend WithEvents lblMapClr1Fill As System.Windows.Forms.Label
    Friend WithEvents lblMapClr2Fill As System.Windows.Forms.Label
    Friend WithEvents lblMapClr3Fill As System.Windows.Forms.Label
    Friend WithEvents lblMapClr4Fill As System.Windows.Forms.Label
    Friend WithEvents chkAreaTree As System.Windows.Forms.CheckBox
    Friend WithEvents tbDataView As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents btnDVRemove As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnDVUp As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnDVSelect As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnDVSelectAll As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents lblDVAltClr As System.Windows.Forms.Label
    Friend WithEvents chkDVAltClr As System.Windows.Forms.CheckBox
    Friend WithEvents lblMapDefClrs As System.Windows.Forms.Label
    Friend WithEvents lstDVSel As GaltaRio.UC.DI_UCRTLControl.RTLListView
    Friend WithEvents lstDVAvl As GaltaRio.UC.DI_UCRTLControl.RTLListView

    Friend WithEvents lblInterfaceLanguage As System.Windows.Forms.Label
    Friend WithEvents lblDatabaseLanguage As System.Windows.Forms.Label
    Friend WithEvents cmbDatabaseLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents lblAvlHeader As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents lblDVSelHeader As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents pnlAvlGrad1 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlAvlGrad2 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlS1SelGrad2 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlS1SelGrad1 As GaltaRio.UC.DI_UCRTLControl.RTLPanel

    Friend WithEvents pnlGeneral As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlLanguage As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlDV As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlMap As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlSound As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents btnDvdown As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnPlay As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents lblSound As System.Windows.Forms.Label
    Friend WithEvents chkClassicView As System.Windows.Forms.CheckBox
    Friend WithEvents nudFontSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnSmooth As System.Windows.Forms.Button
    Friend WithEvents btnBrowseLngFile As System.Windows.Forms.Button
    Friend WithEvents chkRecSourceColor As System.Windows.Forms.CheckBox
    Friend WithEvents lblRecSourceColor As System.Windows.Forms.Label
    Friend WithEvents chkShowComments As System.Windows.Forms.CheckBox
    Friend WithEvents chkIndicatorWithMissingData As System.Windows.Forms.CheckBox
    Friend WithEvents lblAlignment As System.Windows.Forms.Label
    Friend WithEvents pnlAlignment As System.Windows.Forms.Panel
    Friend WithEvents picRight As System.Windows.Forms.PictureBox
    Friend WithEvents picCenter As System.Windows.Forms.PictureBox
    Friend WithEvents picLeft As System.Windows.Forms.PictureBox
    Friend WithEvents chkShowExcel As System.Windows.Forms.CheckBox
    Friend WithEvents chkPresentationSavePrompt As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowRowFiltering As System.Windows.Forms.CheckBox
    Friend WithEvents nudTablePreviewLimit As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblTblPreviewLimit As System.Windows.Forms.Label
    Friend WithEvents nudGraphPreviewLimit As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblGrpPreviewLimit As System.Windows.Forms.Label
    Friend WithEvents lblColorGlobal As System.Windows.Forms.Label
    Friend WithEvents lblColorRecSource As System.Windows.Forms.Label
    Friend WithEvents lblColorDVAltClr As System.Windows.Forms.Label
    Friend WithEvents nudPageSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblPageSize As System.Windows.Forms.Label
End Class
