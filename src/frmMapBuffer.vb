' Dialog that gathers the settings for a map buffer: a name, a reference that is either a layer or
' custom, a target layer and a style. The constructor keeps the map and applies the right-to-left
' setting. Load fills each visible layer combo box and its companion ID combo box in the same
' order, so one index names the same layer in both. Load also takes captions from the language
' file. OK checks the inputs in a fixed order and hides the form only when all pass; each failure
' sets DialogResult to None so the dialog stays open.
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.UC.Common

Public Class frmMapBuffer
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm


    Private moMap As Map


    Public Sub New(ByVal oMap As Map)

        MyBase.New()
        moMap = oMap

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.Mirrored = gbRTL
        fraReference.Mirrored = gbRTL
        ' CInt(True) is -1 in Visual Basic, so Abs gives 1 (RightToLeft.Yes) when gbRTL is set and
        ' 0 (RightToLeft.No) otherwise.
        Dim figurerightleft As Integer = Math.Abs(CInt(gbRTL))
        cboStyle.RightToLeft = CType(figurerightleft, Windows.Forms.RightToLeft)
        cboReferenceLayer.RightToLeft = CType(figurerightleft, Windows.Forms.RightToLeft)
        cboTargetLayer.RightToLeft = CType(figurerightleft, Windows.Forms.RightToLeft)
        rbCustom.RightToLeft = CType(figurerightleft, Windows.Forms.RightToLeft)
        rbLayer.RightToLeft = CType(figurerightleft, Windows.Forms.RightToLeft)

        'Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub frmMapBuffer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oLayer As Layer
        Dim oToolTip As ToolTip
        Dim oXmlDoc As System.Xml.XmlDocument = GetLanguageFile()
        cboReferenceLayer.Items.Clear()
        cboReferenceLayerId.Items.Clear()
        cboTargetLayer.Items.Clear()
        cboTargetLayerId.Items.Clear()

        ' Polygon, arrow and text layers go into both lists; point, rectangle and image point
        ' layers only into the reference list; line, ovel line and image polygon layers only into
        ' the target list. Any other type is skipped. Name and ID are always added together so the
        ' indexes stay aligned.
        For Each oLayer In moMap.Layers
            Select Case oLayer.LayerType
                Case ShapeType.moePolygon, ShapeType.moeArrow, ShapeType.moeText
                    cboReferenceLayer.Items.Add(oLayer.LayerName)
                    cboReferenceLayerId.Items.Add(oLayer.ID)
                    cboTargetLayer.Items.Add(oLayer.LayerName)
                    cboTargetLayerId.Items.Add(oLayer.ID)
                Case ShapeType.moePoint, ShapeType.moeRectangle, ShapeType.moeImagePoint
                    cboReferenceLayer.Items.Add(oLayer.LayerName)
                    cboReferenceLayerId.Items.Add(oLayer.ID)
                Case ShapeType.moeLine, ShapeType.moeOvelLine, ShapeType.moeImagePolygon
                    cboTargetLayer.Items.Add(oLayer.LayerName)
                    cboTargetLayerId.Items.Add(oLayer.ID)
            End Select
        Next

        ' With no usable reference layer, the layer option is disabled and custom is forced on.
        If cboReferenceLayer.Items.Count > 0 Then
            cboReferenceLayer.SelectedIndex = 0
            rbLayer.Checked = True
        Else
            rbLayer.Enabled = False
            cboReferenceLayer.Enabled = False
            rbCustom.Checked = True
        End If

        ' An "ALL" entry with ID "-1" is added only when there are two or more targets, e.g. 3
        ' targets become 4 entries. The next step selects the last entry, so ALL is the default
        ' when it exists, and otherwise the single target is.
        If cboTargetLayer.Items.Count > 1 Then
            cboTargetLayer.Items.Add(GetLngStringValue(oXmlDoc, "ALL"))
            cboTargetLayerId.Items.Add("-1")
        End If
        If cboTargetLayer.Items.Count > 0 Then
            cboTargetLayer.SelectedIndex = cboTargetLayer.Items.Count - 1
        End If

        cboStyle.Items.Clear()
        cboStyle.Items.Add(GetLngStringValue(oXmlDoc, "POINTLAYER"))
        cboStyle.Items.Add(GetLngStringValue(oXmlDoc, "LINELAYER"))
        cboStyle.SelectedIndex = 0

        Me.Text = GetLngStringValue(oXmlDoc, "BUFFER")
        lblName.Text = GetLngStringValue(oXmlDoc, "NAME")
        lblRadius.Text = GetLngStringValue(oXmlDoc, "RADIUS")
        lblKm.Text = GetLngStringValue(oXmlDoc, "KM")
        lblReference.Text = GetLngStringValue(oXmlDoc, "REFERENCE")
        rbCustom.Text = GetLngStringValue(oXmlDoc, "CUSTOMIZE")
        rbLayer.Text = GetLngStringValue(oXmlDoc, "LAYER")
        lblTarget.Text = GetLngStringValue(oXmlDoc, "TARGET")
        oToolTip = New ToolTip
        oToolTip.SetToolTip(btnOk, GetLngStringValue(oXmlDoc, "OK"))
        oToolTip.SetToolTip(btnCancel, GetLngStringValue(oXmlDoc, "CANCEL"))
        oToolTip = Nothing
        oXmlDoc = Nothing
        GaltaRio.UC.Common.CommonUtility.ApplyFont(Me)
    End Sub

    Private Sub cboReferenceLayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboReferenceLayer.SelectedIndexChanged
        ' Relies on both combo boxes holding the same layers at the same indexes.
        cboReferenceLayerId.SelectedIndex = cboReferenceLayer.SelectedIndex
    End Sub

    Private Sub cboTargetLayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTargetLayer.SelectedIndexChanged
        cboTargetLayerId.SelectedIndex = cboTargetLayer.SelectedIndex
    End Sub

    Private Sub rbCustom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCustom.CheckedChanged
        ' Unchecking custom enables the reference layer list again.
        cboReferenceLayer.Enabled = Not rbCustom.Checked
    End Sub

    Private Sub rbLayer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLayer.CheckedChanged
        ' The style choice is enabled only while the reference is not a layer.
        cboStyle.Enabled = Not rbLayer.Checked
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Checks run in order and stop at the first failure: name, reference when a layer is used,
        ' target, then reference differs from target.
        If txtName.Text.Trim = "" Then
            txtName.Focus()
            MessageBoxControl.ShowMsg(DIMessage.MSG00012, Msg_IconType.ICON_INFO, Msg_ButtonType.BUTTON_OK)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf (Not rbCustom.Checked) And (cboReferenceLayerId.Text = "") Then
            cboReferenceLayer.Focus()
            MessageBoxControl.ShowMsg(DIMessage.MSG00012, Msg_IconType.ICON_INFO, Msg_ButtonType.BUTTON_OK)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf cboTargetLayerId.Text = "" Then
            cboTargetLayer.Focus()
            MessageBoxControl.ShowMsg(DIMessage.MSG00012, Msg_IconType.ICON_INFO, Msg_ButtonType.BUTTON_OK)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf (Not rbCustom.Checked) And (cboTargetLayerId.Text = cboReferenceLayerId.Text) Then
            MessageBoxControl.ShowMsg(DIMessage.MSG00013, Msg_IconType.ICON_INFO, Msg_ButtonType.BUTTON_OK)
            cboTargetLayerId.Focus()
            Me.DialogResult = Windows.Forms.DialogResult.None
        Else
            ' Hiding instead of closing keeps the form and its control values available after the
            ' dialog returns.
            Me.Hide()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub
End Class
