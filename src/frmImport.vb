' Lets the user pick one saved selection XML file from the selection folder, shows which of its
' indicator, area, time and source parts hold ids, and copies the ticked parts into the current
' user selection. On load, the adaptation's data files are joined into a filter, and the selection
' list is set up with mirroring, colours and captions from the language file. Double-clicking an
' available file loads it into TempUserSelection and sets the four check boxes. OK needs one
' selected item, then Import resets the user selection, copies the ticked parts, refills the lists
' and raises the change flag before the form closes.
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports GaltaRio.UC.Common
Imports System.IO

Public Class frmImport

    ''' <summary>
    ''' Filled when a file is moved into the selected list, and read by Import.
    ''' </summary>
    Private TempUserSelection As UserSelection

#Region " Form Event "
    Sub New()
        ' Needs to be called before call to Initialize Component()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The form follows gbRTL here, and ApplyLanguageSettings applies it again to the panels,
        ' the selection list and the check boxes.
        Me.Mirrored = gbRTL
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmImport_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Builds a comma-separated filter, so data files A and B give "A,B". The comma is added
        ' only once the string has content, so there is no leading comma. An empty DataFiles
        ' collection leaves the filter empty.
        Dim sDataFileList As String = String.Empty
        For Each sMtdtFile As String In goAdaptation.Reports.DataFiles
            If Not String.IsNullOrEmpty(sDataFileList) Then
                sDataFileList &= ","
            End If
            sDataFileList &= sMtdtFile
        Next
        ApplyLanguageSettings()
        DI5_SelectionList1.diprop_Extension = ".xml"
        DI5_SelectionList1.diprop_FileFilter = sDataFileList
        DI5_SelectionList1.diprop_Address = gsFldrSelection
        ' With single selection, diprop_GetSelectedItems is treated elsewhere as one file name,
        ' which is combined with gsFldrSelection.
        DI5_SelectionList1.diprop_MultiSelect = False
    End Sub

    Private Sub ApplyLanguageSettings()
        Dim iRtl As Integer
        Dim oLangDoc As Xml.XmlDocument = GetLanguageFile()

        CommonUtility.ApplyFont(Me)

        ' CInt(True) is -1 in VB and Math.Abs turns it into 1, while False gives 0. These match
        ' the RightToLeft values No (0) and Yes (1) assigned to the check boxes below.
        iRtl = Math.Abs(CInt(gbRTL))

        pnlTop.Mirrored = gbRTL
        pnlMiddle.Mirrored = gbRTL
        pnlBottom.Mirrored = gbRTL

        ' diprop_RTL is only set when right-to-left is on; otherwise the control keeps its own
        ' setting.
        If gbRTL Then
            DI5_SelectionList1.diprop_RTL = gbRTL
        End If
        SetSelectionList(Me.DI5_SelectionList1)

        Me.DI5_SelectionList1.diprop_gradColor_1 = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantBgColor)
        Me.DI5_SelectionList1.diprop_gradColor_1 = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantColor(0))
        Me.DI5_SelectionList1.diprop_gradColor_2 = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantColor(1))

        chkIndicator.RightToLeft = iRtl
        chkTime.RightToLeft = iRtl
        chkArea.RightToLeft = iRtl
        chkSource.RightToLeft = iRtl

        Dim oToolTip As ToolTip = New ToolTip
        oToolTip.SetToolTip(cmdCancel, GetLngStringValue(oLangDoc, "CANCEL"))
        oToolTip.SetToolTip(cmdOK, GetLngStringValue(oLangDoc, "OK"))
        oToolTip = Nothing
        ' start: code to replace by resource dll value
        Text = GetLngStringValue(oLangDoc, "IMPORT")
        chkIndicator.Text = GetLngStringValue(oLangDoc, "INDICATOR")
        chkTime.Text = GetLngStringValue(oLangDoc, "TIME")
        chkArea.Text = GetLngStringValue(oLangDoc, "AREA")
        chkSource.Text = GetLngStringValue(oLangDoc, "SOURCE")

        ' End: code to replace by resource dll value
        oLangDoc = Nothing
    End Sub

    Private Sub SetSelectionList(ByVal oUC_DI5SelectionList As UC.DI_UCSelectionListControl.DI_SelectionList)
        Dim oLangDom As Xml.XmlDocument = GetLanguageFile()

        With oUC_DI5SelectionList
            .dimet_SetCaptions(UC.DI_UCSelectionListControl.DI_SelectionList.DI5_SelListCaptionFor.enuAvailable, GetLngStringValue(oLangDom, "Available"))
            .dimet_SetCaptions(UC.DI_UCSelectionListControl.DI_SelectionList.DI5_SelListCaptionFor.enuSelected, GetLngStringValue(oLangDom, "Selected"))
            .dimet_SetCaptions(UC.DI_UCSelectionListControl.DI_SelectionList.DI5_SelListCaptionFor.enuLastFiles, GetLngStringValue(oLangDom, "Files"))
            .dimet_SetCaptions(UC.DI_UCSelectionListControl.DI_SelectionList.DI5_SelListCaptionFor.enuRemoveAll, GetLngStringValue(oLangDom, "REMOVEALL"))
            ' When the language file has no text for this key, a fixed "#" caption is used
            ' instead, so the button is never left blank. The same fallback is used for the
            ' select-highlighted caption below.
            If GetLngStringValue(oLangDom, "REMOVEHIGHLIGHTED").Length = 0 Then
                .dimet_SetCaptions(UC.DI_UCSelectionListControl.DI_SelectionList.DI5_SelListCaptionFor.enuRemoveHighlighted, "#Remove highlighted")
            Else
                .dimet_SetCaptions(UC.DI_UCSelectionListControl.DI_SelectionList.DI5_SelListCaptionFor.enuRemoveHighlighted, GetLngStringValue(oLangDom, "REMOVEHIGHLIGHTED"))
            End If
            .dimet_SetCaptions(UC.DI_UCSelectionListControl.DI_SelectionList.DI5_SelListCaptionFor.enuSelectAll, GetLngStringValue(oLangDom, "SELECTALL"))
            If GetLngStringValue(oLangDom, "SELECTHIGHLIGHTED").Length = 0 Then
                .dimet_SetCaptions(UC.DI_UCSelectionListControl.DI_SelectionList.DI5_SelListCaptionFor.enuSelectHighlighted, "#Select highlighted")
            Else
                .dimet_SetCaptions(UC.DI_UCSelectionListControl.DI_SelectionList.DI5_SelListCaptionFor.enuSelectHighlighted, GetLngStringValue(oLangDom, "SELECTHIGHLIGHTED"))
            End If
            ' The layout is refreshed only after every caption has been assigned.
            .SetListsLayout()
        End With
    End Sub
#End Region

#Region " Control Event "
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' An empty string means nothing is in the selected list. The message is shown and the form
        ' stays open without importing.
        If DI5_SelectionList1.diprop_GetSelectedItems = "" Then
            MessageBoxControl.ShowMsg(DIMessage.Import_SelectOneItem, Msg_IconType.Information, Msg_ButtonType.OK)
            Exit Sub
        End If

        ' The form closes after Import even when Import returns early or its error is swallowed.
        Import()

        ' Close import screen after doing import
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub DI5_SelectionList1_DoubleClickAVL() Handles DI5_SelectionList1.DoubleClickAVL
        ' The boxes are cleared first, so ticks from a previously loaded file do not remain if
        ' this file is missing or fails to load.
        chkIndicator.Checked = False
        chkArea.Checked = False
        chkTime.Checked = False
        chkSource.Checked = False
        If (Not String.IsNullOrEmpty(DI5_SelectionList1.diprop_GetSelectedItems)) AndAlso File.Exists(Path.Combine(gsFldrSelection, DI5_SelectionList1.diprop_GetSelectedItems)) Then

            Try
                ' If Load throws, TempUserSelection keeps whatever file was loaded before. If the
                ' update below throws, it holds the new file, and only the boxes set so far stay
                ' ticked.
                TempUserSelection = UserSelection.Load(gsFldrSelection & "\" & DI5_SelectionList1.diprop_GetSelectedItems)

                TempUserSelection.UpdateNIdsFromGIds(goDIConnection, goDIQueries)

                ' Each box is ticked only when its id string is non-empty after the update. The
                ' user can still untick a box before pressing OK.
                If Not String.IsNullOrEmpty(TempUserSelection.IndicatorNIds) Then
                    ' some codes so check it
                    chkIndicator.Checked = True
                End If

                If Not String.IsNullOrEmpty(TempUserSelection.AreaNIds) Then
                    ' some codes so check it
                    chkArea.Checked = True
                End If

                If Not String.IsNullOrEmpty(TempUserSelection.TimePeriodNIds) Then
                    ' some codes so check it
                    chkTime.Checked = True
                End If

                If Not String.IsNullOrEmpty(TempUserSelection.SourceNIds) Then
                    ' some codes so check it
                    chkSource.Checked = True
                End If

            Catch ex As Exception
                MessageBoxControl.ShowMsg(DIMessage.ErrLoadSelFile, Msg_IconType.Information, Msg_ButtonType.OK)
            End Try
        End If
    End Sub

    Private Sub DI5_SelectionList1_DoubleClickSEL() Handles DI5_SelectionList1.DoubleClickSEL

        ' Ticks are cleared, but TempUserSelection still holds the last loaded file.
        chkIndicator.Checked = False
        chkArea.Checked = False
        chkTime.Checked = False
        chkSource.Checked = False

    End Sub
#End Region

#Region "Import USer selection to dup file with selection"
    ''' <summary>
    ''' Any exception is caught and ignored, so a failed import still closes the form without a
    ''' message.
    ''' </summary>
    Private Sub Import()
        Try
            ' Nothing was loaded from a file, so the current selection is kept as it is.
            If TempUserSelection Is Nothing Then
                Exit Sub
            End If

            ' Reset runs before copying, so each part whose box is clear stays as Reset leaves it
            ' instead of keeping earlier ids.
            goUserPreference.UserSelection.Reset()

            If chkIndicator.Checked = True Then
                goUserPreference.UserSelection.IndicatorNIds = TempUserSelection.IndicatorNIds
            End If

            If chkArea.Checked = True Then
                goUserPreference.UserSelection.AreaNIds = TempUserSelection.AreaNIds
            End If

            If chkTime.Checked = True Then
                goUserPreference.UserSelection.TimePeriodNIds = TempUserSelection.TimePeriodNIds
            End If

            If chkSource.Checked = True Then
                goUserPreference.UserSelection.SourceNIds = TempUserSelection.SourceNIds
            End If

            ' All four lists are refilled from the ids just copied, before UserSelectionChanged is
            ' set.
            RefillIndicatorAreaTimeSource(True, True, True, True)

            ' Trigger event to load grid
            goUserPreference.UserSelection.UserSelectionChanged = True

        Catch ex As Exception

        End Try

    End Sub
#End Region
End Class
