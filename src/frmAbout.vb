' The About dialog localizes its texts, then looks up the organization and product content files
' and shows each button only when its file exists on disk. It also changes the name label, the
' live update control and the register button depending on whether this is a Lite setup. The help,
' tour, organization and product buttons re-check that their file exists before passing it to
' RunApplication. When the live update control reports a download, the global gbLiveUpdateReady is
' set and the user is asked whether to exit now. ShowSysInfo finds MSINFO32 through two HKLM
' registry entries and either starts it or explains why it cannot.
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Connection

Public Class frmAbout

#Region "Variables"

    ''' <summary>
    ''' Holds the full paths resolved in Load, which the click handlers reuse. They stay empty until
    ''' Load runs.
    ''' </summary>
    Private OrganizationFileName As String = String.Empty
    Private ProductFileName As String = String.Empty

#End Region

    ''' <summary>
    ''' The form and the three header labels follow gbRTL. The disclaimer and acknowledgement boxes
    ''' follow DILanguage.IsRTL instead, in ApplyLanguageSettings.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.Mirrored = gbRTL
        If gbRTL Then
            Me.lblAppName.RightToLeft = Windows.Forms.RightToLeft.Yes
            Me.lblAppVersion.RightToLeft = Windows.Forms.RightToLeft.Yes
            Me.lblAppCompileTimeDate.RightToLeft = Windows.Forms.RightToLeft.Yes
        End If


    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ApplyLanguageSettings()

        ' GetContentFileName receives the folder built from gsFldrContent plus the subfolder, and
        ' the file name and extension come from the adaptation's content settings.
        OrganizationFileName = GetContentFileName(IO.Path.Combine(gsFldrContent, "Information\Organization\"), goAdaptation.Content.OrganizationFileName, goAdaptation.Content.OrganizationFileExtension)
        ProductFileName = GetContentFileName(IO.Path.Combine(gsFldrContent, "Information\Product\"), goAdaptation.Content.ProductFileName, goAdaptation.Content.ProductFileExtension)

        ' A button is shown only when the name is non-empty and the file exists. The click
        ' handlers test this again, so a file removed after Load is not run.
        If Not String.IsNullOrEmpty(OrganizationFileName) AndAlso IO.File.Exists(OrganizationFileName) Then
            btnOrganization.Visible = True
        Else
            btnOrganization.Visible = False
        End If
        If Not String.IsNullOrEmpty(ProductFileName) AndAlso IO.File.Exists(ProductFileName) Then
            btnProduct.Visible = True
        Else
            btnProduct.Visible = False
        End If

        'if btnProduct not visibile then move btnOrganization on place of btnProduct
        If btnProduct.Visible = False And btnOrganization.Visible = True Then
            btnOrganization.Top = btnProduct.Top
        End If

        ' A Lite setup hides live update and appends " Lite" to the name, so the compile label
        ' reads e.g. "AppName Lite - " followed by the compile time of the running executable.
        If IsDILiteSetup Then
            btnLiveUpdate.Visible = False
            lblAppName.Text = goAdaptation.ApplicationLevel.ApplicationName & " Lite"

            lblAppCompileTimeDate.Text = goAdaptation.ApplicationLevel.ApplicationName _
                & " Lite" & " - " & DICommon.GetCompileDateTime(Application.ExecutablePath)
        Else

            btnLiveUpdate.Visible = True
            lblAppName.Text = goAdaptation.ApplicationLevel.ApplicationName

            lblAppCompileTimeDate.Text = goAdaptation.ApplicationLevel.ApplicationName _
                & " - " & DICommon.GetCompileDateTime(Application.ExecutablePath)
        End If

        ' The font is set in code after the text, so it applies in both branches.
        lblAppName.Font = New Font("Arial", 12, FontStyle.Bold)

        FadeInForm(Me)

        'WORLDWIDE REGISTRATION
        If Not IsDILiteSetup Then
            btnRegister.Visible = True
        Else
            btnRegister.Visible = False
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' The fade-out runs before Close, so the form is still open while it fades.
        FadeOutForm(Me)
        Me.Close()
    End Sub

    Private Sub btnOrganization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOrganization.Click
        If Not String.IsNullOrEmpty(OrganizationFileName) AndAlso IO.File.Exists(OrganizationFileName) Then
            RunApplication(OrganizationFileName)
        End If
    End Sub

    Private Sub btnProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProduct.Click
        If Not String.IsNullOrEmpty(ProductFileName) AndAlso IO.File.Exists(ProductFileName) Then
            RunApplication(ProductFileName)
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' The help file path is resolved on every click rather than cached, so nothing happens if
        ' the file is missing at that moment.
        Dim HelpFileName As String = GetContentFileName(IO.Path.Combine(gsFldrContent, "Help\"), goAdaptation.Content.HelpFileName, goAdaptation.Content.HelpFileExtension)
        If Not String.IsNullOrEmpty(HelpFileName) AndAlso IO.File.Exists(HelpFileName) Then
            RunApplication(HelpFileName)
        End If
    End Sub

    Private Sub btnTour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTour.Click
        Dim TourFileName As String = GetContentFileName(IO.Path.Combine(gsFldrContent, "Tour\"), goAdaptation.Content.TourFileName, goAdaptation.Content.TourFileExtension)
        If Not String.IsNullOrEmpty(TourFileName) AndAlso IO.File.Exists(TourFileName) Then
            RunApplication(TourFileName)
        End If
    End Sub

    ''' <summary>
    ''' This runs on the live update control's own Load event. It passes the "DI_Userinterface"
    ''' identifier, the startup path, a LiveUpdate subfolder and a temp folder under gsFldrStock.
    ''' Adaptation is set to the last folder name of gsFldrAdaptation, which DirectoryInfo.Name
    ''' supplies.
    ''' </summary>
    Private Sub LiveUpdateControl1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLiveUpdate.Load

        Dim AppPath As String = Application.StartupPath
        Dim AdaptDir As IO.DirectoryInfo = New IO.DirectoryInfo(gsFldrAdaptation)
        Dim LiveUpDir As String = IO.Path.Combine(Application.StartupPath, "LiveUpdate")
        Dim TempDir As String = IO.Path.Combine(gsFldrStock, "temp")
        btnLiveUpdate.LiveUpdateControl_Load("DI_Userinterface", AppPath, LiveUpDir, TempDir)
        btnLiveUpdate.Adaptation = AdaptDir.Name

        btnLiveUpdate.DIVersionSitePath = goAdaptation.Content.VersionSite
    End Sub

    Private Sub LiveUpdateControl1_UpdateDownloaded(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLiveUpdate.UpdateDownloaded
        ' The flag is raised before the question is asked. Yes disposes this form and exits the
        ' application, and No clears the flag again.
        gbLiveUpdateReady = True
        Dim res As UC.DI_UCMessageBoxControl.Msg_Buttons
        res = UC.DI_UCMessageBoxControl.MessageBoxControl.ShowCustomMsg(DILanguage.GetLanguageString("LIVE_UPDATE_MSG"), UC.DI_UCMessageBoxControl.Msg_IconType.vmMsgIcon_Question, UC.DI_UCMessageBoxControl.Msg_ButtonType.vmMsgButt_YESNO)
        If res = UC.DI_UCMessageBoxControl.Msg_Buttons.vmMsgButt_Yes Then
            Dispose()
            ExitApplication()
        Else
            gbLiveUpdateReady = False
        End If
    End Sub

    ''' <summary>
    ''' The version label acts as a link that opens the configured version site.
    ''' </summary>
    Private Sub lblAppVersion_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblAppVersion.LinkClicked
        'run the version site
        RunApplication(goAdaptation.Content.VersionSite)
    End Sub

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        ' Registration is attempted only when the connectivity check passes; otherwise the
        ' standard no-internet warning is shown.
        If DICommon.CheckInternetConnectivity Then
            ProcessWorldwideRegistration(False)
        Else
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.NoInternetConnection, UC.DI_UCMessageBoxControl.Msg_IconType.vmMsgIcon_Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.vmMsgButt_OK)
        End If
    End Sub
#Region "System Info"

    ''' <summary>
    ''' Reads the string value SubKeyRef from HKLM\KeyName into the ByRef KeyVal. A missing key
    ''' leaves subKey as Nothing, so GetValue throws, and the error is only written to the console.
    ''' A missing value yields the String.Empty default. Either way the result is False, and True
    ''' comes back only for a non-empty value.
    ''' </summary>
    Private Function GetHKLMValue(ByVal KeyName As String, ByVal SubKeyRef As String, ByRef KeyVal As String) As Boolean
        Dim keyRef As Microsoft.Win32.RegistryKey
        keyRef = Microsoft.Win32.Registry.LocalMachine
        Try
            Using subKey As Microsoft.Win32.RegistryKey = keyRef.OpenSubKey(KeyName)
                KeyVal = CStr(subKey.GetValue(SubKeyRef, String.Empty))
            End Using
        Catch ex As Exception
            Console.WriteLine("GetKeyValue - Error: " & ex.Message.ToString)
        End Try
        If KeyVal IsNot Nothing AndAlso KeyVal.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The first registry entry is used as the full executable path. The fallback entry is treated
    ''' as a folder, so "\MSINFO32.EXE" is appended to it. If both lookups fail, exefolder stays
    ''' empty and the message explains that no entries were found.
    ''' </summary>
    Public Sub ShowSysInfo()

        Try
            Dim info As String
            Dim exefolder As String
            Dim regkey As String = ""
            Dim regvalue As String
            Dim success As Boolean
            regvalue = "PATH"

            regkey = "SOFTWARE\Microsoft\Shared Tools\MSINFO"
            success = GetHKLMValue(regkey, regvalue, exefolder)

            If success = True Then
                info = "Reg path: HKLM\SOFTWARE\Microsoft\Shared Tools\MSINFO\PATH"
            Else
                regkey = "SOFTWARE\Microsoft\Shared Tools Location"
                success = GetHKLMValue(regkey, "MSINFO", exefolder)
                If success = True Then
                    exefolder = exefolder & "\MSINFO32.EXE"
                    info = "Reg path: HKLM\SOFTWARE\Microsoft\Shared Tools Location\MSINFO"
                Else
                    info = "MSInfo Registry Entries not found"
                End If
            End If

            If Not String.IsNullOrEmpty(exefolder) Then
                If IO.File.Exists(exefolder) Then
                    ' The file is started only if it exists, and the sub then returns without
                    ' showing the unavailable message.
                    Shell(exefolder, AppWinStyle.NormalFocus)
                    Exit Sub
                Else
                    info = "MSInfo path not found"
                End If
            End If

            ' The text in brackets tells which step failed: entries missing, file missing, or the
            ' first lookup succeeded but the file was absent.
            MessageBox.Show("System Information is unavailable at this time (" & info & ").", "AboutBox", MessageBoxButtons.OK)
        Catch ex As Exception
            Console.WriteLine("ShowSysInfo  - Error: " & ex.Message.ToString)
            MessageBox.Show("System Information is unavailable at this time (error reading registry).", "AboutBox", MessageBoxButtons.OK)
        End Try
    End Sub

#End Region


    Private Sub ApplyLanguageSettings()

        If DILanguage.IsRTL Then
            txtAcknowledgenment.RightToLeft = Windows.Forms.RightToLeft.Yes
            txtDisclaimer.RightToLeft = Windows.Forms.RightToLeft.Yes
        End If

        'form caption
        Me.Text = "di About"
        'Version 
        lblAppVersion.Text = DILanguage.GetLanguageString( _
            "VERSION") & " - " & goAdaptation.ApplicationLevel.ApplicationVersion & " (" & Application.ProductVersion & ") "

        'disclaimer details
        txtDisclaimer.Text = DILanguage.GetLanguageString("PROD_DISCLAIMER")
        'Acknowlegement
        txtAcknowledgenment.Text = DILanguage.GetLanguageString("PROD_ACKNOWLEDGEMENT")

        'TOOLTIPS FOR BUTTONS 
        Dim tooltip As ToolTip = New ToolTip()
        ' Each tooltip text is looked up by a language key that matches the button's purpose.
        tooltip.SetToolTip(btnOk, DILanguage.GetLanguageString("OK"))
        tooltip.SetToolTip(btnOrganization, DILanguage.GetLanguageString("ORGANIZATION"))
        tooltip.SetToolTip(btnProduct, DILanguage.GetLanguageString("PRODUCT"))
        tooltip.SetToolTip(btnHelp, DILanguage.GetLanguageString("HELP"))
        tooltip.SetToolTip(btnTour, DILanguage.GetLanguageString("TOUR"))
        tooltip.SetToolTip(btnRegister, DILanguage.GetLanguageString("REGISTER"))

        tooltip = Nothing
    End Sub
End Class
