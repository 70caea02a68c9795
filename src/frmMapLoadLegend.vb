' Shows the legend palette files kept in the stock "Map" folder and either saves the current theme
' under a typed name or lets the user pick, preview or delete an existing file. The extension is
' chosen from the theme type on Load, and only then is the folder listed, because the
' BrowsedFolder setter filters the files by that extension. List entries hold bare file names. The
' apply, delete, preview and SelectedFile code rebuild the full path as folder, name and
' extension. Preview and cancel are reported to the owner through events, and apply ends the
' dialog with OK.
Imports System.IO

Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.Utility

Partial Public Class frmMapLoadLegend
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Class Level Variables"

    ''' <summary>
    ''' Backing field for BrowsedFolder, which is the folder that was last listed.
    ''' </summary>
    Private _BrowsedFolder As String = ""

    Private FormMode As AccessMode = AccessMode.Open
    Private CurrentTheme As Theme
    ''' <summary>
    ''' Extension used both to filter the listing and to build each file path. InitializeControls
    ''' replaces it on Load according to the theme type.
    ''' </summary>
    Private PalleteFileType As String = ".plf"

#End Region

#Region "Events"
    Public Event LegendPreviewApplied As MapLegendEventArgs
    Public Event LegendLoadCancelled As MapLegendCancelledEventArgs
#End Region

#Region "Constructor"

    Public Sub New(ByVal mode As AccessMode, ByVal currentTheme As Theme)

        MyBase.New()

        InitializeComponent()

        Me.FormMode = mode
        Me.CurrentTheme = currentTheme

        ApplyLanguageSetings()

    End Sub

    Public Sub New()

        MyBase.New()

        InitializeComponent()

    End Sub

#End Region

#Region "Form Events"

    Private Sub frmMapLoadLegend_Load(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeControls()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnCancel.Click

        ' The owner receives the untouched current theme, so it can restore it after earlier
        ' previews.
        RaiseEvent LegendLoadCancelled(Me, CurrentTheme)

        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        ' In Save mode the text box holds the file name the user typed. In Open mode it only shows
        ' the folder, so nothing is written.
        If FormMode = AccessMode.Save Then

            Dim FileName As String = txtBrowsedFolder.Text.Trim()

            If String.IsNullOrEmpty(FileName) = False Then

                Dim FilePath As String = gsFldrStock & "Map"
                Dim sFileName As String = FilePath & "\" & FileName & Me.PalleteFileType
                Try
                    ' An existing file with the same name is removed first, so the theme is
                    ' written to a new file rather than over the old contents.
                    If File.Exists(sFileName) Then
                        File.Delete(sFileName)
                    End If
                    CurrentTheme.Save(sFileName)
                Catch ex As Exception
                    ShowErrorMessage(ex)
                End Try
            End If

        ElseIf FormMode = AccessMode.Open Then

        End If

        ' OK is returned in both modes, including when the name is empty or the save raised an
        ' error.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnDelete.Click


        If lstLegend.SelectedItems.Count > 0 Then

            If GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.DeleteLegendFile, _
                                                                                                        GaltaRio.UC.DI_UCMessageBoxControl.Msg_IconType.Question, _
                                                                                                        GaltaRio.UC.DI_UCMessageBoxControl.Msg_ButtonType.YesNo, _
                                                                                                        True) = UC.DI_UCMessageBoxControl.Msg_Buttons.Yes Then



                Dim FileName As String = lstLegend.SelectedItem.ToString()


                Dim FilePath As String = gsFldrStock & "Map"

                Dim sFileName As String = FilePath & "\" & FileName & Me.PalleteFileType

                Try

                    If File.Exists(sFileName) Then
                        File.Delete(sFileName)
                    End If

                    ' Assigning the property to itself runs the setter again, which lists the
                    ' folder anew so the deleted file drops out. Any failure in the delete or the
                    ' refresh is ignored.
                    Me.BrowsedFolder = Me.BrowsedFolder

                Catch

                End Try

            End If

        End If

    End Sub

    Private Sub btnPreview_Click(sender As System.Object, e As System.EventArgs) Handles btnPreview.Click

        If Not IsNothing(lstLegend.SelectedItem) Then
            Dim FileName As String = lstLegend.SelectedItem.ToString()

            Dim FilePath As String = gsFldrStock & "Map"
            Dim sFileName As String = FilePath & "\" & FileName & PalleteFileType

            ' A clone is passed so the handler can apply the previewed palette without changing
            ' CurrentTheme.
            RaiseEvent LegendPreviewApplied(Me, sFileName, CurrentTheme.Clone)

        End If

    End Sub

#End Region

    Private Sub ApplyLanguageSetings()

        Me.Mirrored = gbRTL

        ' In VB, CInt(True) is -1, so Abs maps True to 1 (RightToLeft.Yes) and False to 0 (No).
        lstLegend.RightToLeft = Math.Abs(CInt(gbRTL))
        Me.GroupBox1.RightToLeft = Math.Abs(CInt(gbRTL))

        Dim oXmlDoc As Xml.XmlDocument = GetLanguageFile()


        Me.Text = GetLngStringValue(oXmlDoc, "LEGEND")
        Me.chkLabel.Text = GetLngStringValue(oXmlDoc, "CAPTION")
        Me.chkColor.Text = GetLngStringValue(oXmlDoc, "COLOR")
        Me.chkRange.Text = GetLngStringValue(oXmlDoc, "RANGE")
        Me.chkBreaks.Text = DILanguage.GetLanguageString("NUMBEROFBREAKS")

        Dim tt As New ToolTip()
        With tt
            .SetToolTip(Me.btnApply, GetLngStringValue(oXmlDoc, "OK"))
            .SetToolTip(Me.btnCancel, GetLngStringValue(oXmlDoc, "CANCEL"))
            .SetToolTip(Me.btnDelete, DILanguage.GetLanguageString("DELETE"))
            .SetToolTip(Me.btnPreview, DILanguage.GetLanguageString("PREVIEW"))
        End With

        tt = Nothing
        oXmlDoc = Nothing


        UC.Common.CommonUtility.ApplyFont(Me)

    End Sub

    Private Sub InitializeControls()

        ' Chart themes use .plc, dot density themes use .pld, and all other themes use .plf. This
        ' must run before BrowsedFolder is set below.
        If Me.CurrentTheme.Type = ThemeType.Chart Then
            Me.PalleteFileType = ".plc"
        ElseIf Me.CurrentTheme.Type = ThemeType.DotDensity Then
            Me.PalleteFileType = ".pld"
        Else
            Me.PalleteFileType = ".plf"
        End If
        

        Me.BrowsedFolder = gsFldrStock & "Map"

        If FormMode = AccessMode.Open Then
            Me.txtBrowsedFolder.Enabled = False
            ' In Open mode the text box is read-only and shows the listed folder path.
            Me.txtBrowsedFolder.Text = Me._BrowsedFolder
        Else
            Me.btnPreview.Enabled = False
        End If

        If Me.CurrentTheme.Type = ThemeType.Chart Or _
            Me.CurrentTheme.Type = ThemeType.DotDensity Or _
            Me.FormMode = AccessMode.Save Then

            GroupBox1.Visible = False
            ' The list is stretched over the hidden group box. For example, a height of 200 with
            ' Bottom 210, a group box Top of 220 and a group box Height of 80 gives 200 + 80 +
            ' (210 - 220) = 270.
            lstLegend.Height = lstLegend.Height + GroupBox1.Height + (lstLegend.Bottom - GroupBox1.Top)

        End If

        Me.txtBrowsedFolder.Focus()

    End Sub

    Private Sub chkBreaks_CheckedChanged(sender As Object, e As EventArgs) Handles chkBreaks.CheckedChanged
        ' Checking Breaks also checks the three other options. Their handler returns early when a
        ' box is checked, so this causes no loop.
        If chkBreaks.Checked Then
            chkColor.Checked = True
            chkRange.Checked = True
            chkLabel.Checked = True
        End If
    End Sub

    Private Sub chkRange_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkRange.CheckedChanged, chkColor.CheckedChanged, chkLabel.CheckedChanged

        Dim chk As CheckBox = CType(sender, CheckBox)
        ' Only unchecking Range, Color or Label has an effect: Breaks is then cleared, so it is
        ' never left on without all three.
        If chk Is Nothing OrElse chk.Checked Then
            Exit Sub
        End If

        chkBreaks.Checked = False

    End Sub


    Public Property BrowsedFolder() As String
        Get
            Return Me._BrowsedFolder
        End Get
        Set(ByVal value As String)
            Me._BrowsedFolder = value

            Dim oDir As New DirectoryInfo(Me._BrowsedFolder)

            Me.lstLegend.Items.Clear()

            ' The file search uses "*" plus the current extension, so only palettes for this theme
            ' type are listed.
            Dim oFiles() As FileInfo = oDir.GetFiles("*" & PalleteFileType)

            Dim oFile As FileInfo
            For Each oFile In oFiles
                ' Names are stored without their extension, and other code appends PalleteFileType
                ' again to rebuild the path.
                Me.lstLegend.Items.Add(Path.GetFileNameWithoutExtension(oFile.Name))
            Next

            If Me.lstLegend.Items.Count > 0 Then
                ' Selecting the first entry gives Preview and SelectedFile a target without a
                ' click.
                Me.lstLegend.SelectedIndex = 0
            End If

        End Set
    End Property

    Public ReadOnly Property SelectedFile() As String
        Get
            Dim sRetVal As String = String.Empty
            If Not IsNothing(Me.lstLegend.SelectedItem) Then
                Dim FileName As String = Me.lstLegend.SelectedItem.ToString()

                Dim FilePath As String = gsFldrStock & "Map"

                sRetVal = FilePath & "\" & FileName & PalleteFileType
            End If
            ' Returns an empty string when nothing is selected, for example when the folder has no
            ' matching files.
            Return sRetVal
        End Get
    End Property

End Class
