' Shows a dialog that asks for a PowerPoint file path and whether to start a new slideshow or
' insert into an existing one. The choice goes back to the caller through the public fields
' sFileName and sOptionSel. The Browse, Open and New buttons reuse the main form's shared file
' dialogs to fill the path box. Open and New then tick the matching radio button and finish
' through btnOk_Click. Cancel clears both fields, so an empty sOptionSel after closing means no
' choice was made.
Imports GaltaRio.UC.DI_UCMessageBoxControl

Public Class frmGalleryPPTOption
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' The caller reads these after the form closes; sOptionSel is "NEW", "EDIT" or empty.
    ''' </summary>
    Public sFileName As String
    Public sOptionSel As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Mirrors the layout when the application runs right-to-left.
        Mirrored = [Global].gbRTL
        'Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Clearing both fields first means a blank path leaves them empty while the form stays
        ' open. If neither radio button is ticked, the form closes with both fields empty, the
        ' same result as Cancel.
        sOptionSel = ""
        sFileName = ""

        If (txtPPTName.Text.Length = 0) Then
            txtPPTName.Focus()
            MessageBoxControl.ShowMsg(DIMessage.MSG0378, Msg_IconType.Error, Msg_ButtonType.OK) 'FilePathCanNtBeBlnk
            Return
        End If

        ' The radio buttons only choose the option code; the path is taken from the text box in
        ' either case.
        If rbNew.Checked = True Then
            sFileName = txtPPTName.Text
            sOptionSel = "NEW"
        ElseIf rbExisting.Checked = True Then
            sFileName = txtPPTName.Text
            sOptionSel = "EDIT"
        End If

        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        sOptionSel = ""
        sFileName = ""

        'All tasks done 
        Me.Close()

    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click

        If rbNew.Checked = True Then

            ' This dialog belongs to the main form and is shared, so the filter and file name are
            ' reset each time. Otherwise an earlier selection would survive into this use.
            With [Global].goFrmMain.SaveFileDialog1
                .Filter = "Microsoft PowerPoint Presentations(*.ppt)|*.ppt"
                .FileName = ""
                .ShowDialog()
                'Check if user have click Cancel
                If (.FileName.Length > 0) Then
                    txtPPTName.Text = .FileName
                End If
            End With

        ElseIf rbExisting.Checked = True Then

            With [Global].goFrmMain.OpenFileDialog1
                .Filter = "Microsoft PowerPoint Presentations(*.ppt)|*.ppt"
                .FileName = ""
                .ShowDialog()
                'Check if user have click Cancel
                If (.FileName.Length > 0) Then
                    txtPPTName.Text = .FileName
                End If
            End With

        End If

    End Sub

    Private Sub ApplyLanguageSettings()
        Dim xmlDoc As System.Xml.XmlDocument
        xmlDoc = [Global].GetLanguageFile()
        Me.Text = GetLngStringValue(xmlDoc, "COPY_TO_POWERPOINT")
        Me.lblFileName.Text = GetLngStringValue(xmlDoc, "FILENAME")
        Me.lblInsertInto.Text = GetLngStringValue(xmlDoc, "INSERTINTO")
        Me.rbExisting.Text = GetLngStringValue(xmlDoc, "EXISTING_SLIDESHOW")
        Me.rbNew.Text = GetLngStringValue(xmlDoc, "NEW_SLIDESHOW")

        Me.pnlSeperator2.Mirrored = [Global].gbRTL
        Me.pnlSeperatror.Mirrored = [Global].gbRTL

        ' The tooltip texts come from the same language file as the labels.
        Dim tooltip_btn As New ToolTip
        With tooltip_btn
            .SetToolTip(btnBrowse, [Global].GetLngStringValue(xmlDoc, "BROWSE"))
            .SetToolTip(Me.btnCancel, [Global].GetLngStringValue(xmlDoc, "CANCEL"))
            .SetToolTip(Me.btnOpen, [Global].GetLngStringValue(xmlDoc, "OPEN"))
            .SetToolTip(Me.butNew, [Global].GetLngStringValue(xmlDoc, "NEW"))
        End With
        tooltip_btn = Nothing

        xmlDoc = Nothing
    End Sub

    Private Sub frmGalleryPPTOption_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'RTL Modification
        ApplyLanguageSettings()

    End Sub

    Private Sub butNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butNew.Click
        Dim objSaveFileDlg As SaveFileDialog
        ' Default
        objSaveFileDlg = [Global].goFrmMain.SaveFileDialog1
        ' Unlike Browse, the dialog opens in the gsFldrGall folder.
        objSaveFileDlg.InitialDirectory = gsFldrGall
        objSaveFileDlg.Filter = "Microsoft PowerPoint Presentations(*.ppt)|*.ppt"
        objSaveFileDlg.FileName = ""
        objSaveFileDlg.ShowDialog()
        'Check if user have click Cancel
        If (objSaveFileDlg.FileName.Length > 0) Then
            txtPPTName.Text = objSaveFileDlg.FileName
            rbNew.Checked = True
            ' btnOk_Click ignores sender and e, so passing Nothing is enough. The path is already
            ' non-empty here, so the form closes with sOptionSel set to "NEW".
            btnOk_Click(Nothing, Nothing)
        End If
        objSaveFileDlg = Nothing
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Dim objOpenFileDlg As OpenFileDialog
        ' Default
        objOpenFileDlg = [Global].goFrmMain.OpenFileDialog1
        objOpenFileDlg.InitialDirectory = gsFldrGall
        objOpenFileDlg.Filter = "Microsoft PowerPoint Presentations(*.ppt)|*.ppt"
        objOpenFileDlg.FileName = ""
        objOpenFileDlg.ShowDialog()
        'Check if user have click Cancel
        If (objOpenFileDlg.FileName.Length > 0) Then
            txtPPTName.Text = objOpenFileDlg.FileName
            rbExisting.Checked = True
            ' Same shortcut as butNew_Click, except the form closes with sOptionSel set to "EDIT".
            btnOk_Click(Nothing, Nothing)
        End If
        objOpenFileDlg = Nothing
    End Sub


End Class
