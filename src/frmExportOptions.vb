' Lets the user pick one export format and, for XML, choose whether to include indicator, time,
' area and source. The caller sets EnableDataOption before showing the form, then reads IsCanceled
' and the Get... properties after it closes. Those properties read the controls directly rather
' than stored copies. On load the form localizes its captions, applies right-to-left layout, and
' enables formats by user preference and the data flag. HideControls can remove the XML checkboxes
' and pull the lower options up.
Imports System.Xml
Imports GaltaRio.UC.Common

Public Class frmExportOptions
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm
    Private moToolTip As ToolTip
    ''' <summary>
    ''' Starts True, so closing the window any way other than OK reports a cancel; only cmdOK_Click
    ''' clears it.
    ''' </summary>
    Private mbCancelled As Boolean = True
    Private mbHideControls As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.Mirrored = gbRTL
    End Sub

    Private mbEnableData As Boolean

    ''' <summary>
    ''' Read in frmExportOptions_Load, so it must be set before the form is shown to affect the
    ''' database, spreadsheet and SDMX options.
    ''' </summary>
    Public Property EnableDataOption() As Boolean
        Get
            Return mbEnableData
        End Get
        Set(ByVal Value As Boolean)
            mbEnableData = Value
        End Set
    End Property

    ''' <summary>
    ''' Each checked radio overwrites RetVal in turn, so if several were checked the last test
    ''' (SDMX) wins; with none checked the enum's zero value is returned. The setter ignores its
    ''' value, as do the setters of the other Get... properties and IsCanceled.
    ''' </summary>
    Friend Property GetExportOption() As ExportData.DIExportType
        Get
            Dim RetVal As ExportData.DIExportType
            If radCSV.Checked Then RetVal = ExportData.DIExportType.CSV
            If radPDF.Checked Then RetVal = ExportData.DIExportType.PDF
            If radXML.Checked Then RetVal = ExportData.DIExportType.XML
            If radXLS.Checked Then RetVal = ExportData.DIExportType.XLS
            If radHTML.Checked Then RetVal = ExportData.DIExportType.HTML
            If radMDB.Checked Then RetVal = ExportData.DIExportType.MDB
            If radDES.Checked Then RetVal = ExportData.DIExportType.DES
            If radSDMX.Checked Then RetVal = ExportData.DIExportType.SDMX
            Return RetVal
        End Get
        Set(ByVal Value As ExportData.DIExportType)
        End Set
    End Property

    Friend Property GetExportIndicatorOption() As Boolean
        Get
            Return chkIndicator.Checked
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Friend Property GetExportTimeOption() As Boolean
        Get
            Return chkTime.Checked
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Friend Property GetExportAreaOption() As Boolean
        Get
            Return chkArea.Checked
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Friend Property GetExportSourceOption() As Boolean
        Get
            Return chkSource.Checked
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Public Property IsCanceled() As Boolean
        Get
            Return mbCancelled
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

#Region " Form Methods & Events Implementation "
    'Form Control Implementation
    Private Sub frmExportOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Excel export is offered only when the user preference allows it.
        If goUserPreference.General.ShowExcel Then
            radXLS.Enabled = True
        Else
            radXLS.Enabled = False
        End If
        ApplyLanguageSettings()
        ' The three data formats follow EnableDataOption; SDMX is also made visible here.
        radMDB.Enabled = mbEnableData
        radDES.Enabled = mbEnableData
        radSDMX.Visible = True
        radSDMX.Enabled = mbEnableData
        FadeInForm(Me)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Cleared before closing so the caller sees the choice as accepted.
        mbCancelled = False
        FadeOutForm(Me)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        mbCancelled = True
        FadeOutForm(Me)
        Me.Close()
    End Sub
#End Region

    Private Sub radXML_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radXML.CheckedChanged
        ' Fires both when XML becomes checked and when another format replaces it, so the four
        ' content checkboxes are usable only while XML is selected.
        chkIndicator.Enabled = radXML.Checked
        chkTime.Enabled = radXML.Checked
        chkArea.Enabled = radXML.Checked
        chkSource.Enabled = radXML.Checked
    End Sub

    Public Sub HideControls()
        chkIndicator.Visible = False
        chkArea.Visible = False
        chkTime.Visible = False
        chkSource.Visible = False
        ' Distance from the first checkbox row down to the database option. For example,
        ' chkIndicator at Y=60 and radMDB at Y=120 give 60: radMDB moves to 62, radDES and radSDMX
        ' rise by 58, the panel shrinks by 58 and the form by 30.
        Dim iWorkingHeight As Integer = radMDB.Location.Y - chkIndicator.Location.Y
        radMDB.Location = New Point(radMDB.Location.X, radMDB.Location.Y - iWorkingHeight + 2)
        ' X comes from radMDB, whose X the previous line kept, so the three options stay aligned.
        radDES.Location = New Point(radMDB.Location.X, radDES.Location.Y - iWorkingHeight + 2)
        radSDMX.Location = New Point(radMDB.Location.X, radSDMX.Location.Y - iWorkingHeight + 2)
        panelMain.Height = panelMain.Height - iWorkingHeight + 2
        Me.Height = Me.Height - iWorkingHeight + 30
    End Sub

    Private Sub ApplyLanguageSettings()
        'Open Language xml file
        Dim xmlLanguageDoc As XmlDocument
        ' Every caption and tooltip below is looked up by key in this one document.
        xmlLanguageDoc = GetLanguageFile()

        'Apply dynamic labels on the form
        CommonUtility.ApplyFont(Me)

        panelMain.Mirrored = gbRTL
        ' CInt(True) is -1 in VB, so Abs maps True to 1 and False to 0, matching RightToLeft.Yes
        ' and RightToLeft.No.
        Dim iRTL As Integer = Math.Abs(CInt(gbRTL))
        radCSV.RightToLeft = iRTL
        radHTML.RightToLeft = iRTL
        radPDF.RightToLeft = iRTL
        radXLS.RightToLeft = iRTL
        radXML.RightToLeft = iRTL
        radMDB.RightToLeft = iRTL
        radDES.RightToLeft = iRTL
        radSDMX.RightToLeft = iRTL
        chkIndicator.RightToLeft = iRTL
        chkTime.RightToLeft = iRTL
        chkArea.RightToLeft = iRTL
        chkSource.RightToLeft = iRTL


        'apply tooltip.
        Dim toolTip1 As New ToolTip
        toolTip1.SetToolTip(cmdCancel, GetLngStringValue(xmlLanguageDoc, "CANCEL"))
        toolTip1.SetToolTip(cmdOK, GetLngStringValue(xmlLanguageDoc, "OK"))
        toolTip1 = Nothing

        'fill dynamic language in form 

        Me.Text = GetLngStringValue(xmlLanguageDoc, "EXPORTTO")
        radCSV.Text = GetLngStringValue(xmlLanguageDoc, "CSV")
        radHTML.Text = GetLngStringValue(xmlLanguageDoc, "HTML")
        radPDF.Text = GetLngStringValue(xmlLanguageDoc, "PDF")
        radXLS.Text = GetLngStringValue(xmlLanguageDoc, "EXCEL")
        radXML.Text = GetLngStringValue(xmlLanguageDoc, "XML")

        radMDB.Text = GetLngStringValue(xmlLanguageDoc, "DATABASE")
        radDES.Text = GetLngStringValue(xmlLanguageDoc, "GALTARIO_DATA_ENTRY_SPREADSHEET")
        radSDMX.Text = GetLngStringValue(xmlLanguageDoc, "SDMX_DATA")


        'chk
        chkIndicator.Text = GetLngStringValue(xmlLanguageDoc, "INDICATOR")
        chkTime.Text = GetLngStringValue(xmlLanguageDoc, "TIME")
        chkArea.Text = GetLngStringValue(xmlLanguageDoc, "AREA")
        chkSource.Text = GetLngStringValue(xmlLanguageDoc, "SOURCE")

        xmlLanguageDoc = Nothing

    End Sub

    Private Sub radSDMX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radSDMX.CheckedChanged

    End Sub
End Class
