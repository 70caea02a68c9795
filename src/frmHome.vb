' Shows a home screen with two alternative layouts, a classic panel and a new panel, picked from
' the user's ClassicView preference. Load calls CustomizeScreen to dock and show the chosen panel.
' ApplyLanguageSettings, reached through ActivateForm, sets localized text, fixed coordinates and
' the tooltip, then calls LoadImages to fill in that layout's pictures. Resize of either panel
' goes to ResizeScreen to center the layout again. Clicks on labels and pictures either ask
' frmMain for a page or launch a content file. mbFormInitializing and oToolTip are the state these
' routines share.
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.UC.DI_UCMessageBoxControl

Public Class frmHome
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' True only while InitializeComponent runs, so Resize events raised by the designer code
    ''' return early instead of laying out controls that are not fully built.
    ''' </summary>
    Private mbFormInitializing As Boolean
    ''' <summary>
    ''' Created in ApplyLanguageSettings and replaced on each call so the START text follows the
    ''' current language; picWizardStart_Click reuses it only once it exists.
    ''' </summary>
    Private oToolTip As ToolTip

    ''' <summary>
    ''' The initializing flag brackets InitializeComponent, so both panel Resize handlers stay idle
    ''' until every control exists.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        mbFormInitializing = True
        InitializeComponent()
        mbFormInitializing = False

        ' Mirrors the whole form when the current interface language reads right to left.
        Me.Mirrored = Utility.DILanguage.IsRTL

    End Sub

#Region "Home Page Event - Classic & New View"

    ''' <summary>
    ''' The classic panel starts hidden, but CustomizeScreen sets it visible again when the
    ''' ClassicView preference is on.
    ''' </summary>
    Private Sub frmHome_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        pnlClassicView.Visible = False
        CustomizeScreen()
        ' The wizard start picture is moved into the classic panel only when the adaptation allows
        ' classic view and the user also prefers it; otherwise it keeps its designer parent and
        ' gets the DIWizard image.
        If goAdaptation.General.ClassicViewAvailable = True _
            AndAlso goUserPreference.General.ClassicView = True Then
            pnlClassicView.Controls.Add(picWizardStart)
            pnlClassicView.Visible = True
        Else
            If File.Exists(Path.Combine(gsFldrAdaptaionImages, "DIWizard\wizard_start_normal.png")) Then
                picWizardStart.Image = Image.FromFile(Path.Combine(gsFldrAdaptaionImages, "DIWizard/wizard_start_normal.png"))
            End If
        End If
        picWizardStart.Cursor = Cursors.Hand
        ' Calling the MouseLeave handler directly loads the homepage normal image when that file
        ' exists, replacing any image set just above.
        picWizardStart_MouseLeave(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Resets the banner background to white every time the form becomes active.
    ''' </summary>
    Private Sub frmHome_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        picBanner_New.BackColor = System.Drawing.Color.White
    End Sub

    ''' <summary>
    ''' Both panels' Resize events lead to ResizeScreen, which picks the layout from the preference,
    ''' so resizing either panel lays out the active one.
    ''' </summary>
    Private Sub pnlClassicView_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlClassicView.Resize
        If mbFormInitializing Then Return
        ResizeScreen()
    End Sub

    Private Sub pnlNewView_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlNewView.Resize
        If mbFormInitializing Then Return
        ResizeScreen()
    End Sub

    ''' <summary>
    ''' Shared click handler for the four bottom labels; without a database connection it only
    ''' offers to open one. The page name comes from the label name, e.g. lblData becomes "lbldata"
    ''' and then "frmdata", which is passed to ShowRequiredPage.
    ''' </summary>
    Private Sub lblBottomOptions(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblIndicator.Click, lblData.Click, lblArea.Click, lblTime.Click
        If IsNothing(goDIConnection) = True Then
            ShowOpenDatabase()
        Else
            ' Assumes the form is an MDI child whose parent is frmMain.
            Dim oFrmMain As frmMain = Me.MdiParent

            'NOTE: If Indicator and Time-Period is lost, Force User to re-select it.
            'PreData selection
            If Replace(DirectCast(sender, Label).Name.ToLower, "lbl", "frm") = "frmdata" _
                    AndAlso (String.IsNullOrEmpty(goUserPreference.UserSelection.IndicatorNIds) _
                        OrElse String.IsNullOrEmpty(goUserPreference.UserSelection.TimePeriodNIds) _
                        OrElse String.IsNullOrEmpty(goUserPreference.UserSelection.AreaNIds)) Then
                ' Reached only for the Data page when any of the indicator, time period or area
                ' selections is empty; answering No cancels the navigation.
                Dim eResult As GaltaRio.UC.DI_UCMessageBoxControl.Msg_Buttons
                eResult = MessageBoxControl.ShowMsg(DIMessage.Msg_22, Msg_IconType.MsgIcon_Warning, Msg_ButtonType.MsgButton_YesNo, True)
                If eResult = Msg_Buttons.MsgButton_No Then
                    Return

                End If
            End If
            ' Clears the data view filters after a selection change so filters built for the
            ' earlier selection do not carry over to the new page.
            If goUserPreference.UserSelection.UserSelectionChanged = True Then
                goUserPreference.UserSelection.DataViewFilters.Reset()
            End If


            oFrmMain.ShowRequiredPage(Replace(DirectCast(sender, Label).Name.ToLower, "lbl", "frm"))
            oFrmMain = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Each picture is mapped to its matching label and forwarded, so the connection check, the
    ''' Data prompt and the page-name rule all apply unchanged.
    ''' </summary>
    Private Sub picIndicator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picTime.Click, picIndicator.Click, picData.Click, picArea.Click
        Dim sName As String = DirectCast(sender, PictureBox).Name.ToLower
        If sName = picIndicator.Name.ToLower Then
            lblBottomOptions(lblIndicator, e)
        ElseIf sName = picTime.Name.ToLower Then
            lblBottomOptions(lblTime, e)
        ElseIf sName = picArea.Name.ToLower Then
            lblBottomOptions(lblArea, e)
        ElseIf sName = picData.Name.ToLower Then
            lblBottomOptions(lblData, e)
        End If

    End Sub

    ''' <summary>
    ''' Handles the information, gallery and help labels by comparing the lowercased sender name;
    ''' Presentation and Images open their own views before the Select is reached.
    ''' </summary>
    Private Sub lblOrganization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblProduct.Click, lblSearch.Click, lblPresentation.Click, lblTour.Click, lblContent.Click, lblHelpdesk.Click, lblImages.Click, lblOrganization.Click
        Dim csFilePath As String = DirectCast(sender, Label).Name.ToLower
        Dim sFile As String = ""

        If csFilePath.ToLower = "lblPresentation".ToLower Then
            ShowGallery()
        ElseIf csFilePath.ToLower = "lblImages".ToLower Then
            ShowImages()
        Else
            Select Case csFilePath.ToLower
                Case "lblProduct".ToLower
                    ' Builds the product content path from the adaptation's file name and
                    ' extension under Information\Product.
                    sFile = GetContentFileName(Path.Combine(gsFldrContent, "Information\Product\"), goAdaptation.Content.ProductFileName, goAdaptation.Content.ProductFileExtension)
                Case "lblOrganization".ToLower
                    sFile = GetContentFileName(Path.Combine(gsFldrContent, "Information\Organization\"), goAdaptation.Content.OrganizationFileName, goAdaptation.Content.OrganizationFileExtension)
                Case "lblSearch".ToLower
                    ' Search reuses the Indicator navigation; sFile stays empty, so nothing is
                    ' launched afterwards.
                    lblBottomOptions(lblIndicator, Nothing) 'NOTE: Bottom Indicator Menu
                Case "lblTour".ToLower
                    sFile = GetContentFileName(Path.Combine(gsFldrContent, "Tour\"), goAdaptation.Content.TourFileName, goAdaptation.Content.TourFileExtension)
                Case "lblContent".ToLower
                    sFile = GetContentFileName(Path.Combine(gsFldrContent, "Help\"), goAdaptation.Content.HelpFileName, goAdaptation.Content.HelpFileExtension)
                Case "lblHelpdesk".ToLower
                    ' Helpdesk exits at once because it has no file to launch.
                    ShowSupport()
                    Exit Sub
            End Select
            ' Launches only when a path was produced and the file is on disk; missing content is
            ' skipped without a message.
            If Not String.IsNullOrEmpty(sFile) AndAlso File.Exists(sFile) Then
                RunApplication(sFile)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The link banner does nothing only when the home page link is disabled and no link image was
    ''' loaded.
    ''' </summary>
    Private Sub picBottom2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picBottom2.Click
        If goAdaptation.HomePage.ShowHomePageLink = False AndAlso picBottom2.Image Is Nothing Then Exit Sub

        ' The file name joins the link name, a space, the interface language code and the
        ' extension; with name "Link", code "en" and extension "pdf" it becomes
        ' Information\Link\Link en.pdf.
        Dim sFile As String = Path.Combine(gsFldrContent, "Information\Link\" & goAdaptation.Content.LinkFileName & " " & goUserPreference.Language.InterfaceLanguageCode & "." & goAdaptation.Content.LinkFileExtension)
        If Not String.IsNullOrEmpty(sFile) AndAlso File.Exists(sFile) Then
            RunApplication(sFile)
        End If
    End Sub

    ''' <summary>
    ''' Shows the hand cursor under the same condition the click handler uses, so the cursor hints
    ''' only where a click can act.
    ''' </summary>
    Private Sub picBottom2_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picBottom2.MouseHover
        If goAdaptation.HomePage.ShowHomePageLink = False AndAlso picBottom2.Image Is Nothing Then Exit Sub

        picBottom2.Cursor = Cursors.Hand
    End Sub
#End Region

#Region "Wizard Start Section"

    ''' <summary>
    ''' Shows the selected image and a wait cursor while ShowDataWizard runs, then restores the
    ''' arrow cursor.
    ''' </summary>
    Private Sub picWizardStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picWizardStart.Click
        Me.Cursor = Cursors.WaitCursor
        If File.Exists(Path.Combine(gsFldrAdaptaionImages, "homepage\wizard_start_selected.png")) Then
            picWizardStart.Image = Image.FromFile(Path.Combine(gsFldrAdaptaionImages, "homepage/wizard_start_selected.png"))
        End If
        ShowDataWizard()
        Me.Cursor = Cursors.Arrow
        ' Sets the START tooltip again after the wizard returns, using the tooltip built by
        ' ApplyLanguageSettings.
        If Not IsNothing(oToolTip) Then
            oToolTip.SetToolTip(Me.picWizardStart, Utility.DILanguage.GetLanguageString("START"))
        End If

    End Sub

    ''' <summary>
    ''' Swaps in the hover image; if the file is missing, the previous image stays.
    ''' </summary>
    Private Sub picWizardStart_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picWizardStart.MouseEnter
        If File.Exists(Path.Combine(gsFldrAdaptaionImages, "homepage\wizard_start_hover.png")) Then
            picWizardStart.Image = Image.FromFile(Path.Combine(gsFldrAdaptaionImages, "homepage/wizard_start_hover.png"))
        End If
    End Sub

    ''' <summary>
    ''' Restores the normal image; Load also calls this directly to set the first image.
    ''' </summary>
    Private Sub picWizardStart_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picWizardStart.MouseLeave
        If File.Exists(Path.Combine(gsFldrAdaptaionImages, "homepage\wizard_start_normal.png")) Then
            picWizardStart.Image = Image.FromFile(Path.Combine(gsFldrAdaptaionImages, "homepage/wizard_start_normal.png"))
        End If
    End Sub

#End Region

#Region "Common Code"

    ''' <summary>
    ''' Only reapplies the language settings, so the text, images and tooltip follow the current
    ''' preferences each time the form is activated.
    ''' </summary>
    Public Sub ActivateForm(Optional ByVal bChangeData As Boolean = True)
        ApplyLanguageSettings()
    End Sub


    ''' <summary>
    ''' Applies fonts and mirroring, then localized text at fixed coordinates, a fresh tooltip and
    ''' finally the images.
    ''' </summary>
    Friend Sub ApplyLanguageSettings()
        UC.Common.CommonUtility.ApplyFont(Me)
        ' Any exception inside this block is caught and dropped, so a failure at one step silently
        ' skips every step after it, LoadImages included.
        Try
            Dim iMirror As Integer = Math.Abs(CInt(Utility.DILanguage.IsRTL))
            pnlClassicView.Mirrored = Utility.DILanguage.IsRTL
            pnlClscCenter.Mirrored = Utility.DILanguage.IsRTL
            pnlClscCenterBottom.Mirrored = Utility.DILanguage.IsRTL
            pnlClscCenterInner.Mirrored = Utility.DILanguage.IsRTL
            pnlClscCenterMiddle.Mirrored = Utility.DILanguage.IsRTL
            pnlClscCenterTop.Mirrored = Utility.DILanguage.IsRTL

            pnlNewFlash.Mirrored = Utility.DILanguage.IsRTL
            pnlNewInner.Mirrored = Utility.DILanguage.IsRTL
            pnlNewLeft.Mirrored = Utility.DILanguage.IsRTL
            pnlNewView.Mirrored = Utility.DILanguage.IsRTL

            ' Headers use the user font 3 points larger and bold; the four column headers sit at x
            ' 338, 477, 554 and 661, and their options line up under them at y 32, 54 and 76.
            With lblInformationHd
                .Text = Utility.DILanguage.GetLanguageString("INFORMATION")
                .Font = New Font(goUserPreference.Language.FontName, goUserPreference.Language.FontSize + 3, FontStyle.Bold)
                .Left = 338
                .Top = 8
            End With

            With lblOrganization
                .Text = Utility.DILanguage.GetLanguageString("ORGANIZATION")
                .Left = lblInformationHd.Left
                .Top = 32
            End With

            With lblProduct
                .Text = Utility.DILanguage.GetLanguageString("PRODUCT")
                .Left = lblInformationHd.Left
                .Top = 54
            End With

            With lblDataHd
                .Text = Utility.DILanguage.GetLanguageString("DATA")
                .Font = New Font(goUserPreference.Language.FontName, goUserPreference.Language.FontSize + 3, FontStyle.Bold)
                .Left = 477
                .Top = 8
            End With

            With lblSearch
                .Text = Utility.DILanguage.GetLanguageString("SEARCH")
                .Left = lblDataHd.Left
                .Top = 32
            End With

            With lblGalleryHd
                .Text = Utility.DILanguage.GetLanguageString("GALLERY")
                .Font = New Font(goUserPreference.Language.FontName, goUserPreference.Language.FontSize + 3, FontStyle.Bold)
                .Left = 554
                .Top = 8
            End With

            With lblPresentation
                .Text = Utility.DILanguage.GetLanguageString("PRESENTATIONS")
                .Left = lblGalleryHd.Left
                .Top = 32
            End With

            With lblImages
                .Text = Utility.DILanguage.GetLanguageString("IMAGES")
                .Left = lblGalleryHd.Left
                .Top = 54
            End With

            With lblHelpHd
                .Text = Utility.DILanguage.GetLanguageString("HELP")
                .Font = New Font(goUserPreference.Language.FontName, goUserPreference.Language.FontSize + 3, FontStyle.Bold)
                .Left = 661
                .Top = 8
            End With

            With lblContent
                .Text = Utility.DILanguage.GetLanguageString("CONTENT")
                .Left = lblHelpHd.Left
                .Top = 32
            End With

            With lblTour
                .Text = Utility.DILanguage.GetLanguageString("TOUR")
                .Left = lblHelpHd.Left
                .Top = 54
            End With

            With lblHelpdesk
                .Text = Utility.DILanguage.GetLanguageString("HELPDESK")
                .Left = lblHelpHd.Left
                .Top = 76
            End With

            ' Bottom icons are spaced 63 pixels apart (483, 546, 609, 672). Their labels get no
            ' Left here; LoadClassicViewImages centers them and moves them below the icons,
            ' replacing the Top of 65.
            With picIndicator
                .Left = 483
                .Top = 13
            End With

            With lblIndicator
                .Text = Utility.DILanguage.GetLanguageString("INDICATOR")
                .Top = 65
            End With


            With picTime
                .Left = 546
                .Top = 13
            End With

            With lblTime
                .Text = Utility.DILanguage.GetLanguageString("TIMEPERIOD")
                .Top = 65
            End With

            With picArea
                .Left = 609
                .Top = 13
            End With

            With lblArea
                .Text = Utility.DILanguage.GetLanguageString("AREA")
                .Top = 65
            End With

            With picData
                .Left = 672
                .Top = 13
            End With

            With lblData
                .Text = Utility.DILanguage.GetLanguageString("DATA")
                .Top = 65
            End With


            ' Disposes the old tooltip before making a new one, so repeated language changes do
            ' not leave several tooltips attached to the same picture.
            If Not IsNothing(oToolTip) Then
                oToolTip.Dispose()
            End If

            oToolTip = New ToolTip
            oToolTip.SetToolTip(Me.picWizardStart, Utility.DILanguage.GetLanguageString("START"))


            LoadImages()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Loads only the images for the layout the user prefers.
    ''' </summary>
    Private Sub LoadImages()
        If goUserPreference.General.ClassicView = True Then
            LoadClassicViewImages()
        Else
            LoadNewImages()
        End If
    End Sub

    ''' <summary>
    ''' Docks the chosen panel to fill the form and brings it to the front; only the classic view
    ''' also gets the adaptation colors.
    ''' </summary>
    Private Sub CustomizeScreen()
        If goUserPreference.General.ClassicView = True Then
            pnlClassicView.Dock = DockStyle.Fill
            pnlClassicView.BringToFront()
            CustomizeClassicView()
            pnlClassicView.Visible = True
        Else
            pnlNewView.Dock = DockStyle.Fill
            pnlNewView.BringToFront()
            pnlNewView.Visible = True
        End If
    End Sub

    Private Sub ResizeScreen()
        If goUserPreference.General.ClassicView = True Then
            ResizeClassicView()
        Else
            ResizeNewView()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the logo inside the top panel with 2-pixel margins. With panel height 104 and logo
    ''' height 120, 104-4-120 is below 0, so the logo shrinks to 100. With logo height 60, Top
    ''' becomes 104-2-60 = 42, bottom-aligned.
    ''' </summary>
    Private Sub SetImagePositioning()
        If pnlClscCenterTop.Height - 4 - Me.picLogo.Height < 0 Then
            Me.picLogo.Height = pnlClscCenterTop.Height - 4
            Me.picLogo.Top = pnlClscCenterTop.Top - 2
        Else
            Me.picLogo.Top = (Me.pnlClscCenterTop.Height - 2 - Me.picLogo.Height) 'Note: Bottom Aline Logo
            ' If bottom alignment would put the logo above the panel's Top value, the logo is
            ' moved 2 pixels below it and shrunk to the panel height minus 4.
            If Me.picLogo.Top < Me.pnlClscCenterTop.Top Then
                Me.picLogo.Top = Me.pnlClscCenterTop.Top + 2
                Me.picLogo.Height = Me.pnlClscCenterTop.Height - 4
            End If
        End If
    End Sub

    Private Sub LoadClassicViewImages()
        ' The background image or colour is applied to both the classic panel and the main form,
        ' so the area around the home page matches.
        If goAdaptation.HomePage.ShowHomePageBgImage Then
            If File.Exists(gsFldrAdaptaionImages & "BG.jpg") Then
                Me.pnlClassicView.BackgroundImage = Image.FromFile(gsFldrAdaptaionImages & "BG.jpg")
                goFrmMain.BackgroundImage = Image.FromFile(gsFldrAdaptaionImages & "BG.jpg")
            End If
        Else
            If Not IsNothing(goAdaptation.HomePage.HomePageBgColor) Then
                ' ColorTranslator.FromHtml reads the configured colour as an HTML colour such as
                ' "#RRGGBB" or a named colour.
                Me.pnlClassicView.BackColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageBgColor)
                goFrmMain.BackColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageBgColor)
            End If
        End If

        ' Prelude and banner images load without an existence check; if one throws, the error is
        ' shown and every later image load and label placement in this block is skipped.
        Try
            Me.pnlClscCenterMiddle.BackgroundImage = Image.FromFile(gsFldrAdaptaionImages & "ClassicView/prelude.jpg")
            Me.picLogo.Image = Image.FromFile(gsFldrAdaptaionImages & "ClassicView/bannerleft.gif")
            SetImagePositioning()
            If File.Exists(gsFldrAdaptaionImages & "ClassicView\BannerBottom.gif") Then
                Me.picBottom1.Image = Image.FromFile(gsFldrAdaptaionImages & "ClassicView/BannerBottom.gif")
            End If
            If File.Exists(gsFldrAdaptaionImages & "ClassicView\BannerBottom_Link.gif") Then
                Me.picBottom2.Image = Image.FromFile(gsFldrAdaptaionImages & "ClassicView/BannerBottom_Link.gif")
            End If
            Me.picIndicator.Image = Image.FromFile(gsFldrAdaptaionImages & "ClassicView/SPLASH_Indicator.gif")
            Me.picTime.Image = Image.FromFile(gsFldrAdaptaionImages & "ClassicView/SPLASH_Years.gif")
            Me.picArea.Image = Image.FromFile(gsFldrAdaptaionImages & "ClassicView/SPLASH_Area.gif")
            Me.picData.Image = Image.FromFile(gsFldrAdaptaionImages & "ClassicView/SPLASH_Data.gif")

            ' Centers each label under its icon. With icon Left 483, icon width 48 and label width
            ' 60, Left = 483 + (48-60)/2 = 477; the Double result is rounded when stored in the
            ' Integer property.
            Me.lblIndicator.Left = Me.picIndicator.Left + (Me.picIndicator.Width - Me.lblIndicator.Width) / 2
            Me.lblTime.Left = Me.picTime.Left + (Me.picTime.Width - Me.lblTime.Width) / 2
            Me.lblArea.Left = Me.picArea.Left + (Me.picArea.Width - Me.lblArea.Width) / 2
            Me.lblData.Left = Me.picData.Left + (Me.picData.Width - Me.lblData.Width) / 2

            ' Places each label 2 pixels below the bottom of its icon.
            Me.lblIndicator.Top = Me.picIndicator.Top + Me.picIndicator.Height + 2
            Me.lblTime.Top = Me.picTime.Top + Me.picTime.Height + 2
            Me.lblArea.Top = Me.picArea.Top + Me.picArea.Height + 2
            Me.lblData.Top = Me.picData.Top + Me.picData.Height + 2

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

        ' Navigation has its own Try, so a browser failure cannot undo the image loading above.
        Try
            ClassicViewWebBrowser.Navigate(Path.Combine(gsFldrAdaptaionImages, "ClassicView\Flash\home.htm"))
        Catch ex As Exception
            ShowErrorMessage(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' The banner load below sits outside any Try here, so a missing file ends this routine and is
    ''' swallowed by the catch in ApplyLanguageSettings.
    ''' </summary>
    Private Sub LoadNewImages()
        If goAdaptation.HomePage.ShowHomePageBgImage Then
            If File.Exists(gsFldrAdaptaionImages & "BG.jpg") Then
                Me.pnlNewView.BackgroundImage = Image.FromFile(gsFldrAdaptaionImages & "BG.jpg")
            End If
        Else
            If Not IsNothing(goAdaptation.HomePage.HomePageBgColor) Then
                Me.pnlNewView.BackColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageBgColor)
            End If
        End If
        Me.picBanner_New.Image = Image.FromFile(gsFldrAdaptaionImages & "logos/bannerleft.gif")


        Try
            Me.picNewD.Image = Image.FromFile(gsFldrAdaptaionImages & "homepage/top.png")
            Me.picNewB.Image = Image.FromFile(gsFldrAdaptaionImages & "homepage/bottom.png")
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

        ' For right-to-left languages the side images are swapped, so picNewA shows right.png and
        ' picNewC shows left.png.
        If Utility.DILanguage.IsRTL = True Then
            Me.picNewA.Image = Image.FromFile(gsFldrAdaptaionImages & "homepage/right.png")
            Me.picNewC.Image = Image.FromFile(gsFldrAdaptaionImages & "homepage/left.png")
        Else
            Me.picNewA.Image = Image.FromFile(gsFldrAdaptaionImages & "homepage/left.png")
            Me.picNewC.Image = Image.FromFile(gsFldrAdaptaionImages & "homepage/right.png")
        End If


        If File.Exists(Path.Combine(gsFldrAdaptaionImages, "homepage\wizard_start_normal.png")) Then
            picWizardStart.Image = Image.FromFile(Path.Combine(gsFldrAdaptaionImages, "homepage/wizard_start_normal.png"))
        End If

        Try
            ' The ShowClassicImages adaptation flag chooses whether the new view's browser shows
            ' the classic Flash page or the new one.
            If goAdaptation.General.ShowClassicImages Then
                WebBrowser1.Navigate(Path.Combine(gsFldrAdaptaionImages, "ClassicView\Flash\home.htm"))
            Else
                WebBrowser1.Navigate(Path.Combine(gsFldrAdaptaionImages, "Flash\home.htm"))

            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        Finally
        End Try

        ' Forces an immediate repaint so the newly loaded images appear at once.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Every colour comes from the adaptation settings through FromHtml: the three panel bands, the
    ''' column headers, their options and the bottom labels.
    ''' </summary>
    Private Sub CustomizeClassicView()
        ' Sub-pnl BG Color Change
        Me.pnlClscCenterTop.BackColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageTopBgColor)
        Me.pnlClscCenterMiddle.BackColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageMiddleBgColor)
        Me.pnlClscCenterBottom.BackColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageBottomBgColor)

        ' Lable Top Color Change
        Me.lblInformationHd.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageHeadColor)
        Me.lblDataHd.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageHeadColor)
        Me.lblGalleryHd.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageHeadColor)
        Me.lblHelpHd.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageHeadColor)

        Me.lblOrganization.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageHeadOptionColor)
        Me.lblProduct.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageHeadOptionColor)
        Me.lblSearch.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageHeadOptionColor)
        Me.lblPresentation.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageHeadOptionColor)
        Me.lblContent.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageHeadOptionColor)
        Me.lblTour.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageHeadOptionColor)
        Me.lblImages.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageHeadOptionColor)
        Me.lblHelpdesk.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageHeadOptionColor)

        ' Lable Bottom Color Change
        Me.lblIndicator.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageBottomOptionColor)
        Me.lblTime.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageBottomOptionColor)
        Me.lblArea.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageBottomOptionColor)
        Me.lblData.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.HomePage.HomePageBottomOptionColor)

    End Sub

    ''' <summary>
    ''' The center box is hidden while it is resized and moved, then shown again. The bands total
    ''' 104+206+104 = 414, so the inner panel is 745x414 at (8,8) and the outer box 761x430.
    ''' </summary>
    Private Sub ResizeClassicView()
        Me.pnlClscCenter.Visible = False

        Me.pnlClscCenterTop.Height = 104
        Me.pnlClscCenterMiddle.Height = 206
        Me.pnlClscCenterBottom.Height = 104

        With pnlClscCenterInner
            .Left = 8
            .Top = 8
            .Width = 745
            .Height = Me.pnlClscCenterTop.Height + Me.pnlClscCenterMiddle.Height + Me.pnlClscCenterBottom.Height
        End With

        With pnlClscCenter
            .Width = pnlClscCenterInner.Width + 16
            .Height = pnlClscCenterInner.Height + 16
            ' Centers the box in the classic panel. For a 1000x700 panel, Left = 500-380.5 =
            ' 119.5, which rounds to 120, and Top = 350-215 = 135.
            .Left = (Me.pnlClassicView.Width / 2) - (.Width / 2)
            .Top = (Me.pnlClassicView.Height / 2) - (.Height / 2)
            .BackColor = Color.White
        End With

        Me.pnlClscCenter.Visible = True

        ' The wizard picture starts 5 pixels inside the box's right edge, so it overlaps that
        ' edge, and its bottom lines up with the box bottom.
        Me.picWizardStart.Left = pnlClscCenter.Right - 5
        Me.picWizardStart.Top = pnlClscCenter.Bottom - Me.picWizardStart.Height

    End Sub

    ''' <summary>
    ''' Centers a fixed 606x373 inner panel. For a 1000x700 view, Left = 500-303 = 197 and Top =
    ''' 350-186.5 = 163.5, which rounds to 164.
    ''' </summary>
    Private Sub ResizeNewView()
        With Me.pnlNewInner
            .Width = 606
            .Height = 373

            .Left = Me.pnlNewView.Width / 2 - (.Width / 2)
            .Top = Me.pnlNewView.Height / 2 - (.Height / 2)
        End With

        ' Places the wizard picture 5 pixels inside the inner panel's right edge, with its bottom
        ' 5 pixels above the inner panel's bottom.
        Me.picWizardStart.Left = pnlNewInner.Right - 5
        Me.picWizardStart.Top = pnlNewInner.Bottom - Me.picWizardStart.Height - 5


    End Sub

#End Region

End Class 'frmHome
