' Shows a form that collects a user's first and last name, email, organisation and country for
' worldwide registration, prefilling the fields when a stored user GID exists. Load sets the
' images, language and country list, then turns on edit mode if a GID is found. The Register
' button validates the inputs and checks connectivity. It then either registers the user and saves
' the returned GID to DIAdaptations.xml, or updates the existing user. Every close also tries to
' set WorldWideUserRegisteredComplete in that same file, and callers read IsUserRegistered and
' UserGID afterwards.
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Utility

Partial Public Class frmRegistration

#Region "Constants"

    Private Const LOGO_IMAGE_FILENAME As String = "DI_Worldwide_logo.png"
    Private Const BG_IMAGE_FILENAME As String = "DI_Worldwide_bg.jpg"

#End Region ' Constants

#Region "Private Variables"

    ''' <summary>
    ''' Becomes True only after a new registration returns a real GID; it stays False on cancel,
    ''' when offline, and in edit mode.
    ''' </summary>
    Private _IsUserRegistered As Boolean = False

    ''' <summary>
    ''' Holds the GID from a new registration; it stays empty in edit mode even though a stored GID
    ''' exists.
    ''' </summary>
    Private _UserGID As String = String.Empty
    ''' <summary>
    ''' Set in Load when a stored GID is found; it sends btnRegister_Click to UpdateUser instead of
    ''' RegisterUser.
    ''' </summary>
    Private EditMode As Boolean = False
    ''' <summary>
    ''' A single tooltip instance shared by ApplyLanguageSettings and Load, so a later SetToolTip on
    ''' the same button replaces the earlier text.
    ''' </summary>
    Private oToolTip As New ToolTip

#End Region ' Private Variables

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region ' Constructor

#Region "Public Properties"

    ''' <summary>
    ''' indicate whether user is registered or not
    ''' </summary>
    Public ReadOnly Property IsUserRegistered() As Boolean
        Get
            Return _IsUserRegistered
        End Get
    End Property

    ''' <summary>
    ''' Returns registered user GId
    ''' </summary>
    Public ReadOnly Property UserGID() As String
        Get
            Return _UserGID
        End Get
    End Property

#End Region ' Public Properties

#Region "Event Handlers"

    ''' <summary>
    ''' Sets the completion flag however the form closes, including Cancel, validation never passed,
    ''' or a failed registration; load or save errors are ignored.
    ''' </summary>
    Private Sub frmRegistration_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Dim oFilePath As String = System.IO.Path.Combine(Application.StartupPath, "DIAdaptations.xml")
            Dim oAdap As Utility.DIAdaptations = Utility.DIAdaptations.Load(oFilePath)
            oAdap.WorldWideUserRegisteredComplete = True
            oAdap.Save(oFilePath)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmRegistration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Cursor = Cursors.WaitCursor

        ' Set the logo and background image for WorldWide Exercise.
        Try
            ' Each image is assigned only if its file exists, and any error is swallowed, so
            ' missing images leave the designer's defaults and the form still opens.
            Dim oImgPath As String = System.IO.Path.Combine(gsFldrAdaptaionImages, "diWorldwide\" & LOGO_IMAGE_FILENAME)
            If System.IO.File.Exists(oImgPath) Then
                picLogo.Image = Image.FromFile(oImgPath)
            End If
            oImgPath = System.IO.Path.Combine(gsFldrAdaptaionImages, "diWorldwide\" & BG_IMAGE_FILENAME)
            If System.IO.File.Exists(oImgPath) Then
                pnlTop.BackgroundImage = Image.FromFile(oImgPath)
            End If
        Catch ex As Exception
        End Try

        ' Showing and repainting first lets the window appear with the wait cursor while
        ' languages, the country list and stored user details load.
        Me.Show()
        Me.Refresh()

        ' Must run before the edit-mode block, because it sets the REGISTER tooltip that the
        ' UPDATE tooltip below replaces.
        ApplyLanguageSettings()
        FillCountries()

        ' Load the stored user details is present
        Dim sRegisteredUserGId As String = GetWorldWideUserGID()
        ' A non-empty stored GID means the user already registered, so the fields are filled and
        ' the button relabelled for updating.
        If Not String.IsNullOrEmpty(sRegisteredUserGId) Then
            EditMode = True
            LoadUserDetailsInControls(sRegisteredUserGId)
            btnRegister.Text = DILanguage.GetLanguageString("UPDATE")
            oToolTip.SetToolTip(btnRegister, DILanguage.GetLanguageString("UPDATE"))
        End If


        Me.Cursor = Cursors.Default
    End Sub
    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Try
            ' On failure the handler exits before Me.Close, so the form stays open for correction.
            If ValidateInputs() = False Then
                Exit Sub
            End If

            Dim sRegisteredUserGId As String
            ' When offline, only a message is shown and the form still closes below without saving
            ' anything.
            If Utility.DICommon.CheckInternetConnectivity Then
                If Not EditMode Then
                    sRegisteredUserGId = RegisterUser(txtFirstName.Text.Trim, txtLastName.Text.Trim, txtEmail.Text.Trim, txtOrganisation.Text.Trim, cmbCountry.Text)

                    ' Set the registration information in the adaptations file

                    If sRegisteredUserGId <> "-1" Then
                        ' Reached only when RegisterUser did not return its "-1" failure value;
                        ' the GID is saved together with the completion flag.
                        Dim oFilePath As String = System.IO.Path.Combine(Application.StartupPath, "DIAdaptations.xml")
                        Dim oAdap As Utility.DIAdaptations = Utility.DIAdaptations.Load(oFilePath)
                        oAdap.WorldWideUserRegisteredComplete = True
                        oAdap.WorldwideUserGId = sRegisteredUserGId
                        oAdap.Save(oFilePath)
                        _IsUserRegistered = True
                        _UserGID = sRegisteredUserGId
                    End If
                Else
                    ' The update path fetches the stored GID again and does not check UpdateUser's
                    ' outcome, so IsUserRegistered and UserGID are left unchanged.
                    sRegisteredUserGId = GetWorldWideUserGID()
                    DIWorldwide.UpdateUser(sRegisteredUserGId, txtFirstName.Text.Trim, txtLastName.Text.Trim, txtEmail.Text.Trim, txtOrganisation.Text.Trim, cmbCountry.Text)
                End If
            Else
                UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.MSG_PLEASE_CONNECT_TO_INTERNET, _
                    UC.DI_UCMessageBoxControl.Msg_IconType.ICON_INFO, UC.DI_UCMessageBoxControl.Msg_ButtonType.BUTTON_OK)
            End If

            ' Runs after registering, updating or the offline message; an exception anywhere above
            ' skips it and leaves the form open.
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

#End Region ' Event Handlers

#Region "Private Methods"

    Private Sub ApplyLanguageSettings()
        oToolTip.SetToolTip(btnCancel, DILanguage.GetLanguageString("CANCEL"))
        oToolTip.SetToolTip(btnRegister, DILanguage.GetLanguageString("REGISTER"))
        pnlMain.Mirrored = gbRTL


        ' In VB, CInt(True) is -1, so Abs gives 1 (RightToLeft.Yes); False gives 0
        ' (RightToLeft.No).
        Dim diRightToLeft As Integer = Math.Abs(CInt(gbRTL))
        lblFirstName.RightToLeft = CType(diRightToLeft, RightToLeft)
        lblLastName.RightToLeft = CType(diRightToLeft, RightToLeft)
        lblEmail.RightToLeft = CType(diRightToLeft, RightToLeft)
        lblOrganisation.RightToLeft = CType(diRightToLeft, RightToLeft)
        lblCountry.RightToLeft = CType(diRightToLeft, RightToLeft)


        lblFirstName.Text = DILanguage.GetLanguageString("FIRST_NAME")
        lblLastName.Text = DILanguage.GetLanguageString("LAST_NAME")
        lblEmail.Text = DILanguage.GetLanguageString("EMAIL")
        lblOrganisation.Text = DILanguage.GetLanguageString("ORGANISATION")
        lblCountry.Text = DILanguage.GetLanguageString("NOTES_COUNTRY")

        UC.Common.CommonUtility.ApplyFont(Me)
    End Sub

    ''' <summary>
    ''' Passes String.Empty as the fourth argument and maps both an empty or null result and any
    ''' exception to "-1", the value the caller tests for failure.
    ''' </summary>
    Private Function RegisterUser(ByVal userFirstName As String, ByVal userLastName As String, ByVal email As String, _
                                  ByVal organisation As String, ByVal country As String) As String

        Dim sUserGID As String
        Try
            sUserGID = DIWorldwide.RegisterUser(userFirstName, userLastName, email, String.Empty, organisation, country)

            If (String.IsNullOrEmpty(sUserGID)) Then
                sUserGID = "-1"
            End If

        Catch ex As Exception
            sUserGID = "-1"
        End Try
        Return sUserGID
    End Function
    ''' <summary>
    ''' Checks the fields in screen order and stops at the first failure, showing a message and
    ''' focusing that control; the result stays False unless every check passes.
    ''' </summary>
    Private Function ValidateInputs() As Boolean

        ValidateInputs = False

        If txtFirstName.Text.Trim.Length = 0 Then
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.MSG_ENTER_MANDATORY_FIELDS, _
                  UC.DI_UCMessageBoxControl.Msg_IconType.ICON_ERROR, UC.DI_UCMessageBoxControl.Msg_ButtonType.BUTTON_OK)
            txtFirstName.Focus()
            Exit Function
        End If

        If txtLastName.Text.Trim.Length = 0 Then
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.MSG_ENTER_MANDATORY_FIELDS, _
                  UC.DI_UCMessageBoxControl.Msg_IconType.ICON_ERROR, UC.DI_UCMessageBoxControl.Msg_ButtonType.BUTTON_OK)
            txtLastName.Focus()
            Exit Function
        End If

        ' Email is checked by pattern rather than for emptiness; an empty value fails the pattern
        ' and so gets the invalid-email message.
        If Not IsValidEmail(txtEmail.Text.Trim) Then
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.MSG_ENTER_VALID_EMAIL, _
                  UC.DI_UCMessageBoxControl.Msg_IconType.ICON_ERROR, UC.DI_UCMessageBoxControl.Msg_ButtonType.BUTTON_OK)
            txtEmail.Focus()
            Exit Function
        End If

        If txtOrganisation.Text.Trim.Length = 0 Then
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.MSG_ENTER_MANDATORY_FIELDS, _
                  UC.DI_UCMessageBoxControl.Msg_IconType.ICON_ERROR, UC.DI_UCMessageBoxControl.Msg_ButtonType.BUTTON_OK)
            txtOrganisation.Focus()
            Exit Function
        End If

        If cmbCountry.Text.Trim.Length = 0 Then
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.MSG_ENTER_MANDATORY_FIELDS, _
                  UC.DI_UCMessageBoxControl.Msg_IconType.ICON_ERROR, UC.DI_UCMessageBoxControl.Msg_ButtonType.BUTTON_OK)
            cmbCountry.Focus()
            Exit Function
        End If

        ValidateInputs = True

    End Function
    ''' <summary>
    ''' Binds the returned table and displays its second column by Caption, which equals the column
    ''' name unless the caption was set; any error leaves the list empty.
    ''' </summary>
    Private Sub FillCountries()

        Try
            Dim dt As DataTable = DIWorldwide.GetCountryList()
            cmbCountry.DataSource = dt
            cmbCountry.DisplayMember = dt.Columns(1).Caption
        Catch ex As Exception
        End Try

    End Sub
    Public Function IsValidEmail(ByVal inputEmail As String) As Boolean
        ' Nothing is turned into an empty string because Regex.IsMatch throws on a null input.
        If String.IsNullOrEmpty(inputEmail) Then
            inputEmail = String.Empty
        End If
        Dim strRegex As String = "^([a-zA-Z0-9_\-\.]+)@((\[[0-9]{1,3}\." & _
           "[0-9]{1,3}\.[0-9]{1,3}\.)|(([a-zA-Z0-9\-]+\" & _
           ".)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$"

        Dim re As New System.Text.RegularExpressions.Regex(strRegex)
        If re.IsMatch(inputEmail) Then
            Return (True)
        Else
            Return (False)
        End If

    End Function
    ''' <summary>
    ''' Only the first row is used, with columns read by name; on a missing table, no rows, or any
    ''' error the fields stay blank. Setting cmbCountry.Text selects the matching country only if
    ''' that name appears in the bound list.
    ''' </summary>
    Private Sub LoadUserDetailsInControls(ByVal sRegisteredUserGId As String)
        Try
            Dim dt As DataTable = DIWorldwide.GetDIWorldwideUser(sRegisteredUserGId)
            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                txtFirstName.Text = dt.Rows(0).Item("FirstName").ToString()
                txtLastName.Text = dt.Rows(0).Item("LastName").ToString()
                txtEmail.Text = dt.Rows(0).Item("Email").ToString()
                txtOrganisation.Text = dt.Rows(0).Item("Organization").ToString()
                cmbCountry.Text = dt.Rows(0).Item("Country_Name").ToString()
            End If
        Catch ex As Exception

        End Try

    End Sub
#End Region ' Private Methods

End Class
