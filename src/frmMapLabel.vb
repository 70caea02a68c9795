' Edits the label settings of one of three targets, chosen by the constructor used: a map (its
' active theme, active layer or active selection), a Legend, or a FeatureInfo. mi_Mode records
' which one. On load, the combo boxes are filled first, then the apply-to options are enabled and
' checked, and then SetLabelSetting copies the target's current values into the controls through
' ApplyLayerSetting, ApplyThemeSetting, ApplyLeaderSetting and ApplyLabelEffectSetting.
' btnApply_Click writes the controls back into the target, and for a map it redraws the picture
' box through SetMapImage. btnReset_Click loads defaults from freshly built objects, and
' btnOk_Click applies first and closes only when that succeeded.
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports System.IO
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.Utility.GaltaRioConstants
Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.UC.DI_UCMessageBoxControl

Public Class frmMapLabel

    ''' <summary>
    ''' Map whose layers, custom labels, theme template and label-effect settings are read and
    ''' written in mode 0. It is left unset in modes 1 and 2, which is why SetLabelSetting tests it
    ''' for Nothing.
    ''' </summary>
    Private mo_Map As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map
    ''' <summary>
    ''' Picture box that receives the redrawn map image from SetMapImage. It also supplies the
    ''' Graphics used to measure new selection labels in btnApply_Click.
    ''' </summary>
    Private mo_PicMap As PictureBox
    ''' <summary>
    ''' Set to True only around mo_PicMap.Refresh and cleared straight after, in both the apply path
    ''' and the reset path.
    ''' </summary>
    Private mb_Paint As Boolean
    Private moLegend As Legend
    Private moFeatureInfo As FeatureInfo
    ''' <summary>
    ''' May be Nothing. In that case the active-theme option is disabled on load, ApplyThemeSetting
    ''' returns at once, and a mode-0 reset changes nothing.
    ''' </summary>
    Private mo_ActiveTheme As Theme = Nothing
    ''' <summary>
    ''' Key into mo_Map.Layers for the active layer. An empty string disables the active-layer
    ''' option.
    ''' </summary>
    Private ms_LayerId As String
    ''' <summary>
    ''' 0 for a map, 1 for a Legend, 2 for a FeatureInfo. Only the constructors set it, and it
    ''' selects the branch taken in Load, SetLabelSetting, btnApply_Click, btnReset_Click and
    ''' chkLabel_CheckedChanged.
    ''' </summary>
    Private mi_Mode As Integer
    ''' <summary>
    ''' Set True when btnApply_Click cannot build the chosen font, so that btnOk_Click keeps the
    ''' dialog open.
    ''' </summary>
    Private mb_ApplyFailed As Boolean

    ''' <summary>
    ''' Map mode. The fields are stored before InitializeComponent, and SetRTL runs after it because
    ''' SetRTL touches controls that InitializeComponent creates.
    ''' </summary>
    Public Sub New(ByRef oMap As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map, ByRef oPic As PictureBox, ByRef bPaint As Boolean, Optional ByVal sLayerId As String = "", Optional ByRef activeTheme As Theme = Nothing)
        MyBase.New()

        mo_Map = oMap
        mo_PicMap = oPic
        mb_Paint = bPaint
        ms_LayerId = sLayerId 'Actual Reference No of Active Layer in the Map
        mo_ActiveTheme = activeTheme
        mi_Mode = 0
        InitializeComponent()
        'Set Right to Left
        SetRTL()
    End Sub
    ''' <summary>
    ''' Legend mode. No map, picture box or theme is stored, so every mode-0 path must stay
    ''' unreachable while mi_Mode is 1.
    ''' </summary>
    Public Sub New(ByRef Legend As Legend)
        MyBase.New()

        moLegend = Legend
        mi_Mode = 1
        InitializeComponent()
        'Set Right to Left
        SetRTL()
    End Sub
    ''' <summary>
    ''' FeatureInfo mode. Only the label on/off switch, the font and the color apply here; the field
    ''' selection stays disabled.
    ''' </summary>
    Public Sub New(ByRef FeatureInfo As FeatureInfo)
        MyBase.New()

        moFeatureInfo = FeatureInfo
        mi_Mode = 2
        InitializeComponent()
        'Set Right to Left
        SetRTL()
    End Sub

#Region "Private Methods"

    '****************************************
    ' Name: SetRTL
    ' Date: 21 Aug 06
    ' Description : Set UI Controls to Right to Left
    '****************************************
    Private Sub SetRTL()

        Dim m_bRTL As Integer

        'Control Form IsMirrored Property
        Me.Mirrored = gbRTL
        Me.pnlLabel.Mirrored = gbRTL

        'Set Controls Property to Right to Left
        m_bRTL = Math.Abs(CInt(gbRTL))
        ' m_bRTL is assigned to each RightToLeft property. In VB, CInt(True) is -1, so Math.Abs
        ' turns True into 1 (RightToLeft.Yes) and False into 0 (RightToLeft.No).
        Me.cboFontName.RightToLeft = m_bRTL
        Me.cboFontStyle.RightToLeft = m_bRTL
        Me.nudFontSize.RightToLeft = m_bRTL
        Me.nudCharacterSpacing.RightToLeft = m_bRTL
        Me.rbActiveTheme.RightToLeft = m_bRTL
        Me.rbActiveLayer.RightToLeft = m_bRTL
        Me.rbActiveSelection.RightToLeft = m_bRTL
        Me.chkLabel.RightToLeft = m_bRTL
        Me.ChkAreaId.RightToLeft = m_bRTL
        Me.chkAreaName.RightToLeft = m_bRTL
        Me.chkDataValue.RightToLeft = m_bRTL
        Me.chkSubgroup.RightToLeft = m_bRTL
        Me.chkTimePeriod.RightToLeft = m_bRTL
        Me.chkUnit.RightToLeft = m_bRTL
        Me.chkMultipleRow.RightToLeft = m_bRTL
        Me.chkIndented.RightToLeft = m_bRTL
        Me.chkWhereDataExists.RightToLeft = m_bRTL
        Me.chkLeaderLine.RightToLeft = m_bRTL
        Me.nudLeaderSize.RightToLeft = m_bRTL
        Me.cboLeaderStyle.RightToLeft = m_bRTL
        Me.cmbEffectType.RightToLeft = m_bRTL
        Me.chklabelEffects.RightToLeft = m_bRTL

    End Sub

    ''' <summary>
    ''' The order matters here. The combo lists must be filled before SetLabelSetting looks items up
    ''' by name or index, and ApplyLanguageSettings runs last so that its texts override the
    ''' designer captions.
    ''' </summary>
    Private Sub frmMapLabel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim iFontFamily As FontFamily
        ' Add font Names to the Combo Box
        For Each iFontFamily In FontFamily.Families
            ' Every installed font family name is listed. SetLabelSetting falls back to index 0
            ' when a stored font name is not in this list.
            cboFontName.Items.Add(iFontFamily.Name)
        Next iFontFamily
        iFontFamily.Dispose()


        ' GetNames returns names in value order. ApplyLabelEffectSetting later sets SelectedIndex
        ' to the numeric Effect, so index and value line up only while LabelEffect values run 0,
        ' 1, 2 and so on.
        Dim lbheffectName() As String = System.Enum.GetNames(GetType(LabelEffect))
        For Each effectname As String In lbheffectName
            cmbEffectType.Items.Add(effectname)
        Next
        ' Preselects the third effect name by position, as the default for a target that has no
        ' effect settings.
        cmbEffectType.SelectedIndex = 2

        ' As with effects, SetLabelSetting and btnApply_Click treat the combo index as the
        ' LabelCase value in both directions.
        Dim lbCaseName() As String = System.Enum.GetNames(GetType(LabelCase))
        For Each caseName As String In lbCaseName
            cboCase.Items.Add(caseName)
        Next
        cboCase.SelectedIndex = 0

        ' Add FontStyle to the Combo Box
        Dim FontStyleTypeNames() As String = System.Enum.GetNames(GetType(FontStyle))
        Dim FontStyleTypeName As String

        ' FontStyle names come out in value order: Regular 0, Bold 1, Italic 2, Underline 4,
        ' Strikeout 8, at indices 0 to 4. This is why the style Select Case blocks map Underline
        ' to 3 and Strikeout to 4.
        For Each FontStyleTypeName In FontStyleTypeNames
            cboFontStyle.Items.Add(FontStyleTypeName)
        Next FontStyleTypeName

        Dim iCount As Integer
        'Add Leader Style to the Combo Box
        cboLeaderStyle.Items.Clear()
        ' Items 0 to 4 are the DashStyle values Solid through DashDotDot. cboLeaderStyle_DrawItem
        ' casts each item index to DashStyle, and the stored LeaderStyle is that same index.
        For iCount = 0 To 4
            'Pen.DashStyle "It throws overflow exception, from there i get the range 0-4
            cboLeaderStyle.Items.Add(iCount)
        Next
        cboLeaderStyle.SelectedIndex = 0

        'Decide which option to be Enabled
        If mi_Mode = 0 Then
            Dim oNewLayer As Layer
            ' The first layer holding any selected area makes the selection option the default.
            ' The priority is selection, then active layer, then active theme.
            For Each oNewLayer In mo_Map.Layers
                'Check Whether Galary/ Layer has an Active Selection
                If oNewLayer.SelectedArea.Count > 0 Then
                    ' Checking a radio button here raises ActiveSelection_CheckedChanged, which
                    ' already runs SetLabelSetting before the explicit call at the end of this
                    ' block.
                    rbActiveSelection.Checked = True
                    Exit For
                End If
            Next
            'There  is no Active Selection
            If Not rbActiveSelection.Checked Then
                ' Without any selection, the selection option stays unchecked and cannot be
                ' chosen.
                rbActiveSelection.Enabled = False
            End If
            'Checking An Active Layer is Present
            If ms_LayerId = "" Then
                ' With no active layer key, mo_Map.Layers(ms_LayerId) is never reached through
                ' this option.
                rbActiveLayer.Enabled = False
            Else
                'The Radio Button Should be enabled, if theres no Active Selection or Active Map
                If Not rbActiveSelection.Checked Then rbActiveLayer.Checked = True
            End If

            'Checking The Active Theme is available
            If IsNothing(mo_ActiveTheme) = True Then
                ' With no theme, ApplyThemeSetting and the theme branch of btnApply_Click cannot
                ' be chosen from the UI.
                rbActiveTheme.Enabled = False
            Else
                'The Radio Button Should be enabled, if theres no Active Selection or Active Map or Active layer
                If Not rbActiveSelection.Checked And Not rbActiveLayer.Checked Then rbActiveTheme.Checked = True
            End If
            '// Set the Settings for the Layer
            SetLabelSetting()
        Else
            ' Legend and FeatureInfo targets have no apply-to choice and no leader lines, so those
            ' controls are hidden.
            lblApply.Visible = False
            rbActiveTheme.Visible = False
            rbActiveLayer.Visible = False
            rbActiveSelection.Visible = False
            lblSeparator.Visible = False
            lblLeaderSeparator.Visible = False
            chkLeaderLine.Visible = False
            lblLeaderColor.Visible = False
            cboLeaderStyle.Visible = False
            nudLeaderSize.Visible = False

            ' The label panel moves up into the space that the hidden apply-to row leaves.
            pnlLabel.Top = lblApply.Top
            SetLabelSetting()
        End If


        ' Runs after the settings are loaded, so it only changes captions and tooltips and never
        ' values.
        ApplyLanguageSettings()
    End Sub


    '****************************************
    ' Function name :SetLabelSetting
    ' Purpose : To Validate and set the values into label setting
    ' Creation Date : 11 Dec 06
    '****************************************
    Private Sub SetLabelSetting()

        'Initialise the label field check boxes
        ChkAreaId.Checked = False
        ' Together with the line above, the six field boxes are cleared first, because the parsing
        ' loops further down only ever set boxes to True.
        chkAreaName.Checked = False
        chkDataValue.Checked = False
        chkUnit.Checked = False
        chkSubgroup.Checked = False
        chkTimePeriod.Checked = False

        ' mo_Map is Nothing in modes 1 and 2, so the where-data-exists box is only loaded for a
        ' map.
        If Not IsNothing(mo_Map) Then
            chkWhereDataExists.Checked = mo_Map.ShowLabelWhereDataExists
        End If

        ' In mode 0 the three radio checks below are separate If blocks. Because the buttons are
        ' exclusive, at most one of them runs, and the last block handles the case where none is
        ' checked.
        If mi_Mode = 0 Then
            'If Active Selection is available then show label for that 
            ' else show for Layer or theme
            If rbActiveSelection.Checked Then 'label Properties they have changed active section
                ' Collects at most one layer ID, because the loop stops at the first layer with a
                ' selection.
                Dim arlLayerID As ArrayList
                Dim oNewLayer As Layer
                arlLayerID = New ArrayList
                For Each oNewLayer In mo_Map.Layers
                    'Check Whether Gallery/ Layer has an Active Selection
                    If oNewLayer.SelectedArea.Count > 0 Then
                        arlLayerID.Add(oNewLayer.ID)
                        Exit For
                    End If
                Next
                If arlLayerID.Count > 0 Then
                    ' The layer is fetched again by its ID string from the map's collection.
                    oNewLayer = mo_Map.Layers(CStr(arlLayerID(0)))
                    ' The first selected area decides what is shown. If it already has a
                    ' CustomLabel, that label's own settings, including the leader, fill the form.
                    ' Otherwise the owning layer's defaults are shown.
                    If oNewLayer.SelectedArea.Count > 0 And oNewLayer.ModifiedLabels.ContainsKey(oNewLayer.SelectedArea(0)) Then
                        Dim oCal As CustomLabel
                        Dim cKey As Char
                        Dim iCouner As Integer

                        oCal = oNewLayer.ModifiedLabels.Item(oNewLayer.SelectedArea(0))
                        chkLabel.Checked = oCal.Visible
                        ' LabelField holds field digits, optionally separated by commas. After the
                        ' commas are removed, each digit 0 to 5 checks one box and any other
                        ' character is ignored. For example, "0,2" becomes "02" and checks Area ID
                        ' and Data Value.
                        Dim carKey() As Char = oCal.LabelField.Replace(",", "").ToCharArray
                        For iCouner = 0 To carKey.Length - 1
                            cKey = carKey(iCouner)

                            If cKey = "0"c Then
                                ChkAreaId.Checked = True
                            ElseIf cKey = "1"c Then
                                chkAreaName.Checked = True
                            ElseIf cKey = "2"c Then
                                chkDataValue.Checked = True
                            ElseIf cKey = "3"c Then
                                chkUnit.Checked = True
                            ElseIf cKey = "4"c Then
                                chkSubgroup.Checked = True
                            ElseIf cKey = "5"c Then
                                chkTimePeriod.Checked = True
                            End If
                        Next

                        chkMultipleRow.Checked = oCal.MultiRow
                        chkIndented.Checked = oCal.Indent
                        ' A font name that is not installed falls back to the first listed family
                        ' instead of leaving the combo empty.
                        If cboFontName.Items.Contains(oCal.LabelFont.Name) Then
                            cboFontName.Text = oCal.LabelFont.Name
                        Else
                            cboFontName.SelectedIndex = 0
                        End If
                        nudFontSize.Value = oCal.LabelFont.Size

                        ' Only single styles are matched. A combined value such as Bold Or Italic
                        ' (3) hits no Case and leaves the style combo unchanged.
                        Select Case oCal.LabelFont.Style
                            Case FontStyle.Regular, FontStyle.Bold, FontStyle.Italic
                                cboFontStyle.SelectedIndex = oCal.LabelFont.Style
                            Case FontStyle.Underline
                                cboFontStyle.SelectedIndex = 3
                            Case FontStyle.Strikeout
                                cboFontStyle.SelectedIndex = 4
                        End Select

                        lblForeColor.BackColor = oCal.ForeColor

                        chkLeaderLine.Checked = oCal.LeaderVisible
                        lblLeaderColor.BackColor = oCal.LeaderColor
                        ' LeaderStyle is used directly as an index into the 0 to 4 DashStyle list
                        ' filled on load.
                        cboLeaderStyle.SelectedIndex = oCal.LeaderStyle
                        nudLeaderSize.Value = oCal.LeaderWidth

                        nudCharacterSpacing.Value = oCal.LabelCharacterSpacing
                        ' The numeric LabelCase doubles as the combo index, following the
                        ' value-order mapping set up on load.
                        cboCase.SelectedIndex = oCal.LabelCase

                        ' When ShowLabelEffects is False, chklabelEffects is not touched and keeps
                        ' whatever state it had before.
                        If oNewLayer.ShowLabelEffects = True Then
                            ApplyLabelEffectSetting(oNewLayer.LabelEffectSettings)
                        End If
                        ' Returning here skips the fraLabelField line below.
                        ' chkLabel_CheckedChanged already keeps the panel in step whenever
                        ' chkLabel.Checked changes in this mode.
                        Exit Sub
                    Else
                        ' The selected area has no custom label, so the layer's label defaults are
                        ' shown. Leader values come from any existing custom label of that layer.
                        ApplyLayerSetting(oNewLayer.ID)
                        ApplyLeaderSetting(oNewLayer)
                        If oNewLayer.ShowLabelEffects = True Then
                            ApplyLabelEffectSetting(oNewLayer.LabelEffectSettings)
                        End If
                    End If
                Else
                    ' No layer has a selection any more, so the theme's settings are shown. The
                    ' leader controls come from the first layer that has at least one custom
                    ' label.
                    ApplyThemeSetting()
                    For Each oNewLayer In mo_Map.Layers
                        'Check Whether Gallery/ Layer has an Active Selection
                        If ApplyLeaderSetting(oNewLayer) Then
                            Exit For
                        End If
                    Next
                End If
                fraLabelField.Enabled = chkLabel.Checked
            End If

            ' The active layer supplies label fields and font from the layer itself, leader
            ' settings from its first custom label, and effects only when the layer has them
            ' switched on.
            If rbActiveLayer.Checked Then
                ApplyLayerSetting(ms_LayerId)
                ApplyLeaderSetting(mo_Map.Layers(ms_LayerId))
                If mo_Map.Layers(ms_LayerId).ShowLabelEffects = True Then
                    ApplyLabelEffectSetting(mo_Map.Layers(ms_LayerId).LabelEffectSettings)
                End If
            End If
            ' Theme mode reads label effects from the map-level settings, which btnApply_Click
            ' stores on mo_Map when the theme option is applied.
            If rbActiveTheme.Checked Then
                ApplyThemeSetting()
                Dim oNewLayer As Layer
                For Each oNewLayer In mo_Map.Layers
                    'Check Whether Gallery/ Layer has an Active Selection
                    If ApplyLeaderSetting(oNewLayer) Then
                        Exit For
                    End If
                Next
                If mo_Map.ShowLabelEffects = True Then
                    ApplyLabelEffectSetting(mo_Map.LabelEffectSettings)
                End If


            End If
            ' With every option unchecked, the form shows the first layer's settings, because the
            ' final branch of btnApply_Click writes to all point, line and polygon layers.
            If Not rbActiveSelection.Checked And Not rbActiveLayer.Checked And Not rbActiveTheme.Checked Then
                ApplyLayerSetting(mo_Map.Layers(0).ID)
            End If

        ElseIf mi_Mode = 1 Then
            'Label Properties for Legend
            Dim oLegend As Legend
            Dim arrcKey() As Char
            Dim cKey As Char
            Dim iCouner As Integer

            oLegend = Me.moLegend
            ' A Legend keeps its label font in MarkerFont and its text color in Color. These map
            ' onto the same controls that layers use.
            chkLabel.Checked = oLegend.LabelVisible
            fraLabelField.Enabled = chkLabel.Checked

            arrcKey = oLegend.LabelField.Replace(",", "").ToCharArray
            For iCouner = 0 To arrcKey.Length - 1
                cKey = arrcKey(iCouner)

                If cKey = "0"c Then
                    ChkAreaId.Checked = True
                ElseIf cKey = "1"c Then
                    chkAreaName.Checked = True
                ElseIf cKey = "2"c Then
                    chkDataValue.Checked = True
                ElseIf cKey = "3"c Then
                    chkUnit.Checked = True
                ElseIf cKey = "4"c Then
                    chkSubgroup.Checked = True
                ElseIf cKey = "5"c Then
                    chkTimePeriod.Checked = True
                End If
            Next

            chkMultipleRow.Checked = oLegend.LabelMultiRow
            chkIndented.Checked = oLegend.LabelIndented

            If cboFontName.Items.Contains(oLegend.MarkerFont.Name) Then
                cboFontName.Text = oLegend.MarkerFont.Name
            Else
                cboFontName.SelectedIndex = 0
            End If
            nudFontSize.Value = oLegend.MarkerFont.Size

            Select Case oLegend.MarkerFont.Style
                Case FontStyle.Regular, FontStyle.Bold, FontStyle.Italic
                    cboFontStyle.SelectedIndex = oLegend.MarkerFont.Style
                Case FontStyle.Underline
                    cboFontStyle.SelectedIndex = 3
                Case FontStyle.Strikeout
                    cboFontStyle.SelectedIndex = 4
            End Select

            lblForeColor.BackColor = oLegend.Color
            ' Clears only the local reference; moLegend still holds the legend for btnApply_Click
            ' and btnReset_Click.
            oLegend = Nothing
        ElseIf mi_Mode = 2 Then
            Dim iFeatureInfo As FeatureInfo
            'Lable Properties for FeatureInfo
            iFeatureInfo = Me.moFeatureInfo
            ' The field panel is disabled outright, and chkLabel_CheckedChanged skips mode 2, so
            ' later toggles of chkLabel never enable it.
            chkLabel.Checked = iFeatureInfo.LabelSet
            fraLabelField.Enabled = False
            If cboFontName.Items.Contains(iFeatureInfo.LabelFont.Name) Then
                cboFontName.Text = iFeatureInfo.LabelFont.Name
            Else
                cboFontName.SelectedIndex = 0
            End If
            nudFontSize.Value = iFeatureInfo.LabelFont.Size

            Select Case iFeatureInfo.LabelFont.Style
                Case FontStyle.Regular, FontStyle.Bold, FontStyle.Italic
                    cboFontStyle.SelectedIndex = iFeatureInfo.LabelFont.Style
                Case FontStyle.Underline
                    cboFontStyle.SelectedIndex = 3
                Case FontStyle.Strikeout
                    cboFontStyle.SelectedIndex = 4
            End Select

            lblForeColor.BackColor = iFeatureInfo.LabelColor
            iFeatureInfo = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Copies the leader settings of the first CustomLabel that the layer's ModifiedLabels
    ''' enumerator yields and returns True. A layer without custom labels returns the default False,
    ''' which lets callers keep looping over layers until one answers True.
    ''' </summary>
    Private Function ApplyLeaderSetting(ByVal _Layer As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Layer) As Boolean
        If _Layer.ModifiedLabels.Count > 0 Then
            Dim ome As IDictionaryEnumerator
            ome = _Layer.ModifiedLabels.GetEnumerator

            Dim oCal As CustomLabel
            ' The Return inside the loop means only the first entry is ever read. Which entry that
            ' is depends on the dictionary's enumeration order.
            While ome.MoveNext
                oCal = CType(ome.Value, CustomLabel)
                chkLeaderLine.Checked = oCal.LeaderVisible
                lblLeaderColor.BackColor = oCal.LeaderColor
                cboLeaderStyle.SelectedIndex = oCal.LeaderStyle
                nudLeaderSize.Value = oCal.LeaderWidth
                Return True
            End While
        End If
    End Function


    '****************************************
    ' Function name :ApplyLabelEffectSettings
    ' Purpose : Assign Label Effect settings to form fields.
    ' Creation Date : 31 Oct 07
    '****************************************
    Private Sub ApplyLabelEffectSetting(ByVal _Labeleffects As LabelEffectSetting)
        ' Any exception from these assignments, such as an index or depth the controls reject, is
        ' swallowed. The later assignments are then simply skipped.
        Try
            If IsNothing(_Labeleffects) = False Then
                chklabelEffects.Checked = True
                ' Uses the numeric Effect as the combo index, which matches the value-ordered
                ' names filled on load.
                cmbEffectType.SelectedIndex = _Labeleffects.Effect
                nudDepth.Value = _Labeleffects.Depth
                lblEffectColor.BackColor = _Labeleffects.EffectColor
            Else
                chklabelEffects.Checked = False
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Loads layer-level label settings only. Leader and effect controls are left to
    ''' ApplyLeaderSetting and ApplyLabelEffectSetting. LayerId must be a key present in
    ''' mo_Map.Layers.
    ''' </summary>
    Private Sub ApplyLayerSetting(ByVal LayerId As String)
        Dim _Layer As Layer
        _Layer = mo_Map.Layers(LayerId)
        ChkAreaId.Checked = False
        chkAreaName.Checked = False
        chkDataValue.Checked = False
        chkUnit.Checked = False
        chkSubgroup.Checked = False
        chkTimePeriod.Checked = False
        ' Enabling fraLabelField directly here covers the case where chkLabel.Checked does not
        ' change, so its handler does not fire.
        chkLabel.Checked = _Layer.LabelVisible
        fraLabelField.Enabled = _Layer.LabelVisible

        Dim cKey As Char

        Dim iCouner As Integer
        Dim carKey() As Char = _Layer.LabelField.Replace(",", "").ToCharArray
        For iCouner = 0 To carKey.Length - 1
            cKey = carKey(iCouner)

            If cKey = "0"c Then
                ChkAreaId.Checked = True
            ElseIf cKey = "1"c Then
                chkAreaName.Checked = True
            ElseIf cKey = "2"c Then
                chkDataValue.Checked = True
            ElseIf cKey = "3"c Then
                chkUnit.Checked = True
            ElseIf cKey = "4"c Then
                chkSubgroup.Checked = True
            ElseIf cKey = "5"c Then
                chkTimePeriod.Checked = True
            End If
        Next

        chkMultipleRow.Checked = _Layer.LabelMultirow
        chkIndented.Checked = _Layer.LabelIndented
        If cboFontName.Items.Contains(_Layer.LabelFont.Name) Then
            cboFontName.Text = _Layer.LabelFont.Name
        Else
            cboFontName.SelectedIndex = 0
        End If
        ' The font size is placed in the NumericUpDown as is; btnApply_Click later rounds it to a
        ' whole number when building the font.
        nudFontSize.Value = _Layer.LabelFont.Size
        nudCharacterSpacing.Value = _Layer.LabelCharacterSpacing
        cboCase.SelectedIndex = _Layer.LabelCase

        Select Case _Layer.LabelFont.Style
            Case FontStyle.Regular, FontStyle.Bold, FontStyle.Italic
                cboFontStyle.SelectedIndex = _Layer.LabelFont.Style
            Case FontStyle.Underline
                cboFontStyle.SelectedIndex = 3
            Case FontStyle.Strikeout
                cboFontStyle.SelectedIndex = 4
        End Select
        lblForeColor.BackColor = _Layer.LabelColor
        _Layer = Nothing
    End Sub

    ''' <summary>
    ''' The theme counterpart of ApplyLayerSetting. It reads the same label fields, font, color,
    ''' spacing and case from mo_ActiveTheme and leaves leader and effect controls alone.
    ''' </summary>
    Private Sub ApplyThemeSetting()
        '// If ActiveTheme is Nothing, exiting this function...
        If IsNothing(mo_ActiveTheme) = True Then
            Exit Sub
        End If
        ChkAreaId.Checked = False
        chkAreaName.Checked = False
        chkDataValue.Checked = False
        chkUnit.Checked = False
        chkSubgroup.Checked = False
        chkTimePeriod.Checked = False
        Dim _Theme As Theme
        _Theme = mo_ActiveTheme
        chkLabel.Checked = _Theme.LabelVisible
        fraLabelField.Enabled = _Theme.LabelVisible

        Dim cKey As Char

        Dim iCouner As Integer
        Dim carKey() As Char = _Theme.LabelField.Replace(",", "").ToCharArray
        For iCouner = 0 To carKey.Length - 1
            cKey = carKey(iCouner)

            If cKey = "0"c Then
                ChkAreaId.Checked = True
            ElseIf cKey = "1"c Then
                chkAreaName.Checked = True
            ElseIf cKey = "2"c Then
                chkDataValue.Checked = True
            ElseIf cKey = "3"c Then
                chkUnit.Checked = True
            ElseIf cKey = "4"c Then
                chkSubgroup.Checked = True
            ElseIf cKey = "5"c Then
                chkTimePeriod.Checked = True
            End If
        Next

        chkMultipleRow.Checked = _Theme.LabelMultirow
        chkIndented.Checked = _Theme.LabelIndented
        If cboFontName.Items.Contains(_Theme.LabelFont.Name) Then
            cboFontName.Text = _Theme.LabelFont.Name
        Else
            cboFontName.SelectedIndex = 0
        End If
        nudFontSize.Value = _Theme.LabelFont.Size
        Select Case _Theme.LabelFont.Style
            Case FontStyle.Regular, FontStyle.Bold, FontStyle.Italic
                cboFontStyle.SelectedIndex = _Theme.LabelFont.Style
            Case FontStyle.Underline
                cboFontStyle.SelectedIndex = 3
            Case FontStyle.Strikeout
                cboFontStyle.SelectedIndex = 4
        End Select
        lblForeColor.BackColor = _Theme.LabelColor
        'code for label spacing
        nudCharacterSpacing.Value = _Theme.LabelCharacterSpacing
        cboCase.SelectedIndex = _Theme.LabelCase

        _Theme = Nothing

    End Sub

    '****************************************
    ' Function name :GetLabelEffectSettings
    ' Purpose : Get the Label Effect settings
    ' Creation Date : 31 Oct 07
    '****************************************
    Private Function GetLabelEffectSettings() As LabelEffectSetting
        ' Returns Nothing when effects are switched off, and callers store that Nothing as the
        ' target's LabelEffectSettings. When effects are on, each call builds a separate new
        ' object.
        Dim _LabelEffectSetting As LabelEffectSetting = Nothing
        If chklabelEffects.Checked = True Then
            _LabelEffectSetting = New LabelEffectSetting
            ' Convert.ToInt32 on a Decimal rounds to the nearest whole number, with halves going
            ' to the even neighbour. For example, 2.5 gives 2.
            _LabelEffectSetting.Depth = Convert.ToInt32(nudDepth.Value)
            If cmbEffectType.SelectedIndex >= 0 Then
                ' The effect is parsed back from the displayed name, so the stored value follows
                ' the name rather than the combo position.
                _LabelEffectSetting.Effect = [Enum].Parse(GetType(LabelEffect), cmbEffectType.SelectedItem)
            End If
            _LabelEffectSetting.EffectColor = lblEffectColor.BackColor
        End If
        Return _LabelEffectSetting
    End Function
#End Region

#Region "Control Events"

    ''' <summary>
    ''' One handler serves all three options. It runs for each radio whose state changes, so
    ''' switching options reloads the form once for the button losing its check and once for the one
    ''' gaining it.
    ''' </summary>
    Private Sub ActiveSelection_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbActiveTheme.CheckedChanged, rbActiveLayer.CheckedChanged, rbActiveSelection.CheckedChanged
        SetLabelSetting()
    End Sub

    ''' <summary>
    ''' The flag is cleared before applying, so a failure from an earlier click does not block
    ''' closing. The dialog closes only if btnApply_Click did not report a font error.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        mb_ApplyFailed = False
        btnApply_Click(btnApply, New System.EventArgs())
        If mb_ApplyFailed Then Exit Sub
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Field selection means nothing for a FeatureInfo, so mode 2 leaves the panel disabled.
    ''' </summary>
    Private Sub chkLabel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLabel.CheckedChanged
        If mi_Mode <> 2 Then
            fraLabelField.Enabled = chkLabel.Checked
        End If
    End Sub

    ''' <summary>
    ''' Indenting depends on multi-row labels. Turning multi-row off disables indent and forces it
    ''' off.
    ''' </summary>
    Private Sub chkMultipleRow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMultipleRow.CheckedChanged

        chkIndented.Enabled = chkMultipleRow.Checked
        If Not chkIndented.Enabled Then chkIndented.Checked = False

    End Sub

    ''' <summary>
    ''' Counts the checked fields. Multi-row is offered only when two or more are checked. For
    ''' example, Area Name alone gives a count of 1, so multi-row and indent are both cleared and
    ''' disabled; adding Unit gives 2 and re-enables multi-row.
    ''' </summary>
    Private Sub ChkLabelField_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAreaName.CheckedChanged, ChkAreaId.CheckedChanged, chkDataValue.CheckedChanged, chkSubgroup.CheckedChanged, chkTimePeriod.CheckedChanged, chkUnit.CheckedChanged
        Dim iCount As Integer = 0

        If ChkAreaId.Checked Then iCount += 1
        If chkAreaName.Checked Then iCount += 1
        If chkDataValue.Checked Then iCount += 1
        If chkUnit.Checked Then iCount += 1
        If chkSubgroup.Checked Then iCount += 1
        If chkTimePeriod.Checked Then iCount += 1

        If iCount > 1 Then
            chkMultipleRow.Enabled = True
        Else
            chkMultipleRow.Checked = False
            chkMultipleRow.Enabled = False
            chkIndented.Checked = False
            chkIndented.Enabled = False
        End If
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' A freshly built Layer supplies the default label field, font, color and effect values
        ' for all three modes.
        Dim lbDefault As New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Layer()
        Dim oLegend As Legend
        Dim oFeatureInfo As FeatureInfo
        If mi_Mode = 0 Then

            Dim oNewLayer As Layer
            Dim oTheme As Theme
            Dim oLayerDefaultSetting As Layer
            'Label Properties for Active Theme
            oTheme = mo_ActiveTheme
            ' The mode-0 reset runs only when an active theme exists. Without one, nothing is
            ' reset.
            If Not IsNothing(oTheme) Then
                oLayerDefaultSetting = lbDefault
                'Label Properties for Active Layer
                With oTheme
                    'Set the Show theme Label for Active layer to the default Setting
                    .LabelVisible = True
                    .LabelField = oLayerDefaultSetting.LabelField
                    .LabelMultirow = oLayerDefaultSetting.LabelMultirow
                    .LabelIndented = oLayerDefaultSetting.LabelIndented
                    .LabelFont = oLayerDefaultSetting.LabelFont
                    .LabelColor = oLayerDefaultSetting.LabelColor
                End With
                For Each oNewLayer In mo_Map.Layers

                    ' Clearing ModifiedLabels drops every per-area custom label in every layer,
                    ' including labels created for a selection.
                    oNewLayer.ModifiedLabels.Clear()

                    oNewLayer.LabelVisible = True
                    oNewLayer.LabelField = oLayerDefaultSetting.LabelField
                    oNewLayer.LabelMultirow = oLayerDefaultSetting.LabelMultirow
                    oNewLayer.LabelIndented = oLayerDefaultSetting.LabelIndented
                    oNewLayer.LabelFont = oLayerDefaultSetting.LabelFont
                    oNewLayer.LabelColor = oLayerDefaultSetting.LabelColor


                    ' Effects are reset per layer and, below, on the map, so theme-mode loading in
                    ' SetLabelSetting also sees the defaults.
                    oNewLayer.ShowLabelEffects = oLayerDefaultSetting.ShowLabelEffects
                    oNewLayer.LabelEffectSettings = oLayerDefaultSetting.LabelEffectSettings

                Next
                oLayerDefaultSetting = Nothing


                mo_Map.ShowLabelEffects = lbDefault.ShowLabelEffects
                mo_Map.LabelEffectSettings = lbDefault.LabelEffectSettings

                ApplyThemeSetting()
                ' The first call pushes a default LabelEffectSetting's type, depth and color into
                ' the controls. The second call then unchecks chklabelEffects, which disables
                ' those controls through chklabelEffects_CheckedChanged.
                ApplyLabelEffectSetting(New LabelEffectSetting)
                ApplyLabelEffectSetting(Nothing)

                ' Same redraw sequence as after Apply: the old image is dropped, the box is
                ' refreshed with mb_Paint raised, and then SetMapImage renders a fresh bitmap.
                mo_PicMap.Image = Nothing
                mb_Paint = True
                mo_PicMap.Refresh()
                mb_Paint = False
                SetMapImage()
                mb_Paint = False

            End If

        ElseIf mi_Mode = 1 Then
            ' Field, multi-row and indent defaults come from a new Legend, while the font and
            ' color defaults come from the default Layer.
            Dim nlenged As New Legend

            'Label Properties for the Legend
            oLegend = Me.moLegend
            oLegend.LabelVisible = True
            oLegend.LabelField = nlenged.LabelField
            oLegend.LabelMultiRow = nlenged.LabelMultiRow
            oLegend.LabelIndented = nlenged.LabelIndented
            oLegend.MarkerFont = lbDefault.LabelFont
            oLegend.Color = lbDefault.LabelColor
            oLegend = Nothing
            nlenged = Nothing
            SetLabelSetting()
        ElseIf mi_Mode = 2 Then
            Dim nFeatureInfo As FeatureInfo

            'Label Properties for FeatureInfo
            oFeatureInfo = Me.moFeatureInfo
            ' A new FeatureInfo built with the same caption supplies the default font and color.
            nFeatureInfo = New FeatureInfo(oFeatureInfo.Caption)

            oFeatureInfo.LabelSet = True
            oFeatureInfo.LabelFont = nFeatureInfo.LabelFont
            oFeatureInfo.LabelColor = nFeatureInfo.LabelColor
            nFeatureInfo = Nothing
            oFeatureInfo = Nothing
            ' Reloads the controls from the reset object so that the form shows the new values.
            SetLabelSetting()
        End If

    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Falls back to Regular when no style is selected. The parse ignores case, so the names
        ' listed by cboFontName_SelectionChangeCommitted match in any letter case.
        Dim iFontStyle As FontStyle = FontStyle.Regular
        If Not IsNothing(cboFontStyle.SelectedItem) Then
            iFontStyle = CType([Enum].Parse(GetType(FontStyle), cboFontStyle.SelectedItem.ToString(), True), FontStyle)
        End If
        Dim oFont As Font

        Try
            ' The size is rounded to a whole number. If the Font constructor throws, the message
            ' is shown, the failure flag is set and focus returns to the font name, and nothing is
            ' written to any target.
            oFont = New Font(cboFontName.Text, Convert.ToInt32(nudFontSize.Value), iFontStyle)
        Catch ex As Exception
            GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.enumEnterValidFont, GaltaRio.UC.DI_UCMessageBoxControl.Msg_IconType.enumError, GaltaRio.UC.DI_UCMessageBoxControl.Msg_ButtonType.enumOnlyOK, True)
            mb_ApplyFailed = True
            cboFontName.Focus()
            Exit Sub
        End Try

        Dim sValue As String = ""
        Dim oNewLayer As Layer
        Dim oNewModifiedLabel As CustomLabel
        ' Builds the field string in the fixed order 0 to 5, without commas. For example, Area
        ' Name plus Unit gives "13". The readers strip commas, so both forms load the same way.
        If ChkAreaId.Checked Then
            sValue &= "0"
        End If
        If chkAreaName.Checked Then
            sValue &= "1"
        End If
        If chkDataValue.Checked Then
            sValue &= "2"
        End If
        If chkUnit.Checked Then
            sValue &= "3"
        End If
        If chkSubgroup.Checked Then
            sValue &= "4"
        End If
        If chkTimePeriod.Checked Then
            sValue &= "5"
        End If

        If mi_Mode = 0 Then
            '// Setting for Theme
            If rbActiveTheme.Checked = True Then
                Dim oTheme As Theme
                oTheme = mo_ActiveTheme
                ' Falls back to a new Theme so that the With block always has an object to work
                ' on; its values still flow to the layers.
                If IsNothing(oTheme) = True Then oTheme = New Theme
                With oTheme
                    .LabelVisible = chkLabel.Checked
                    .LabelField = sValue
                    .LabelMultirow = chkMultipleRow.Checked
                    .LabelIndented = chkIndented.Checked
                    .LabelFont = oFont
                    .LabelColor = lblForeColor.BackColor
                    .LabelCase = cboCase.SelectedIndex
                    .LabelCharacterSpacing = nudCharacterSpacing.Value
                    Dim iom As IDictionaryEnumerator
                    For Each oNewLayer In mo_Map.Layers

                        If Not oNewLayer.IsDIB Then

                            Select Case oNewLayer.LayerType
                                ' A VB Case range matches every ShapeType whose numeric value lies
                                ' between Unknown and Polygon, inclusive.
                                Case ShapeType.Unknown To ShapeType.Polygon
                                    oNewLayer.LabelVisible = .LabelVisible
                                    oNewLayer.LabelField = .LabelField
                                    oNewLayer.LabelMultirow = .LabelMultirow
                                    oNewLayer.LabelIndented = .LabelIndented
                                    oNewLayer.LabelFont = .LabelFont
                                    oNewLayer.LabelColor = .LabelColor

                                    oNewLayer.ShowLabelEffects = chklabelEffects.Checked
                                    ' Calling GetLabelEffectSettings per layer gives each layer
                                    ' its own effect object, or Nothing when effects are off.
                                    oNewLayer.LabelEffectSettings = GetLabelEffectSettings()

                                    oNewLayer.LabelCase = cboCase.SelectedIndex
                                    oNewLayer.LabelCharacterSpacing = nudCharacterSpacing.Value
                                    iom = oNewLayer.ModifiedLabels.GetEnumerator
                                    While iom.MoveNext
                                        oNewModifiedLabel = CType(iom.Value, CustomLabel)

                                        oNewModifiedLabel.Visible = .LabelVisible
                                        oNewModifiedLabel.LabelField = .LabelField
                                        oNewModifiedLabel.MultiRow = .LabelMultirow
                                        oNewModifiedLabel.Indent = .LabelIndented
                                        oNewModifiedLabel.LabelFont = .LabelFont
                                        oNewModifiedLabel.ForeColor = .LabelColor
                                        oNewModifiedLabel.LabelCase = cboCase.SelectedIndex
                                        oNewModifiedLabel.LabelCharacterSpacing = nudCharacterSpacing.Value

                                        'Leader is not compulsary for Theme, so LEADER Line value is assigned to 
                                        oNewModifiedLabel.LeaderVisible = chkLeaderLine.Checked
                                        oNewModifiedLabel.LeaderColor = lblLeaderColor.BackColor
                                        oNewModifiedLabel.LeaderStyle = cboLeaderStyle.SelectedIndex
                                        oNewModifiedLabel.LeaderWidth = nudLeaderSize.Value
                                    End While
                            End Select
                        End If
                    Next
                    ' The chosen font and color, on a transparent background, also become the map
                    ' template's label font.
                    Dim objnew As New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.FontSetting(oFont, lblForeColor.BackColor, System.Drawing.Color.Transparent)
                    mo_Map.TemplateStyle.LabelFontSetting.FontTemplate = objnew
                    ' Records this theme as the map's selected theme by its ID.
                    mo_Map.SelectedThemeID = .ID
                    oTheme = Nothing
                    'Save the label effect value in map itself
                    mo_Map.ShowLabelWhereDataExists = chkWhereDataExists.Checked
                    mo_Map.ShowLabelEffects = chklabelEffects.Checked
                    ' The effects are stored on the map as well, and theme-mode loading in
                    ' SetLabelSetting reads them from there.
                    mo_Map.LabelEffectSettings = GetLabelEffectSettings()

                End With

            ElseIf rbActiveLayer.Checked = True Then
                '// Setting for Layer
                'Label Properties for ACtive layer
                Dim oNewMarker As Layer
                Dim iom As IDictionaryEnumerator

                ' The active-layer option touches only that layer and its own custom labels, and
                ' stores that layer's effects. The where-data-exists flag is still map-wide.
                oNewMarker = mo_Map.Layers(ms_LayerId)
                With oNewMarker
                    .LabelVisible = chkLabel.Checked
                    .LabelField = sValue
                    .LabelMultirow = chkMultipleRow.Checked
                    .LabelIndented = chkIndented.Checked
                    .LabelFont = oFont
                    .LabelColor = lblForeColor.BackColor
                    .LabelCase = cboCase.SelectedIndex
                    .LabelCharacterSpacing = nudCharacterSpacing.Value
                    iom = oNewMarker.ModifiedLabels.GetEnumerator

                    While iom.MoveNext
                        oNewModifiedLabel = CType(iom.Value, CustomLabel)
                        oNewModifiedLabel.Visible = .LabelVisible
                        oNewModifiedLabel.LabelField = .LabelField
                        oNewModifiedLabel.MultiRow = .LabelMultirow
                        oNewModifiedLabel.Indent = .LabelIndented
                        oNewModifiedLabel.LabelFont = .LabelFont
                        oNewModifiedLabel.ForeColor = .LabelColor

                        'Leader is not compulsary for Theme, so LEADER Line value is assigned to 
                        oNewModifiedLabel.LeaderVisible = chkLeaderLine.Checked
                        oNewModifiedLabel.LeaderColor = lblLeaderColor.BackColor
                        oNewModifiedLabel.LeaderStyle = cboLeaderStyle.SelectedIndex
                        oNewModifiedLabel.LeaderWidth = nudLeaderSize.Value
                        oNewModifiedLabel.LabelCase = cboCase.SelectedIndex
                        oNewModifiedLabel.LabelCharacterSpacing = nudCharacterSpacing.Value
                    End While
                    'Setting the Property into the Layer if Label Effect needs
                    .ShowLabelEffects = chklabelEffects.Checked
                    .LabelEffectSettings = GetLabelEffectSettings()
                End With
                mo_Map.ShowLabelWhereDataExists = chkWhereDataExists.Checked
            ElseIf rbActiveSelection.Checked Then
                Dim iCount As Integer
                Dim sKey As String
                Dim oShape As Shape
                Dim sf As StringFormat
                Dim ptArray() As PointF
                Dim arTransMatix() As Single
                Dim newMatrix As Matrix
                Dim rcLabel As RectangleF
                Dim rcTransLabel As RectangleF
                sf = New StringFormat
                arTransMatix = mo_Map.TransMatrix
                ' Builds the map-to-screen transform from the six elements of mo_Map.TransMatrix,
                ' in the order the Matrix constructor expects: m11, m12, m21, m22, dx, dy.
                newMatrix = New Matrix(arTransMatix(0), arTransMatix(1), arTransMatix(2), arTransMatix(3), arTransMatix(4), arTransMatix(5))
                For Each oNewLayer In mo_Map.Layers
                    For iCount = 0 To oNewLayer.SelectedArea.Count - 1
                        sKey = oNewLayer.SelectedArea(iCount)
                        If oNewLayer.ModifiedLabels.ContainsKey(sKey) Then
                            oNewModifiedLabel = CType(oNewLayer.ModifiedLabels.Item(sKey), CustomLabel)
                            oNewModifiedLabel.Visible = chkLabel.Checked
                            oNewModifiedLabel.LabelField = sValue
                            oNewModifiedLabel.MultiRow = chkMultipleRow.Checked
                            oNewModifiedLabel.Indent = chkIndented.Checked
                            oNewModifiedLabel.LabelFont = oFont
                            oNewModifiedLabel.ForeColor = lblForeColor.BackColor
                            oNewModifiedLabel.LabelCase = cboCase.SelectedIndex
                            oNewModifiedLabel.LabelCharacterSpacing = nudCharacterSpacing.Value
                            oNewModifiedLabel.LeaderVisible = chkLeaderLine.Checked
                            oNewModifiedLabel.LeaderColor = lblLeaderColor.BackColor
                            oNewModifiedLabel.LeaderStyle = cboLeaderStyle.SelectedIndex
                            oNewModifiedLabel.LeaderWidth = nudLeaderSize.Value
                            oNewModifiedLabel = Nothing
                        Else
                            ' The shape is looked up by the same area key used for the selection
                            ' and for ModifiedLabels.
                            oShape = oNewLayer.Records.Item(sKey)
                            oNewModifiedLabel = New CustomLabel
                            With oNewModifiedLabel
                                .AreaID = sKey
                                .Visible = chkLabel.Checked
                                .LabelField = sValue
                                .MultiRow = chkMultipleRow.Checked
                                .Indent = chkIndented.Checked
                                .LabelFont = oFont
                                .ForeColor = lblForeColor.BackColor

                                'Setting Leader as for Layer style
                                .LabelCase = cboCase.SelectedIndex
                                .LabelCharacterSpacing = nudCharacterSpacing.Value
                                .LeaderVisible = chkLeaderLine.Checked
                                .LeaderColor = lblLeaderColor.BackColor
                                .LeaderStyle = cboLeaderStyle.SelectedIndex
                                .LeaderWidth = nudLeaderSize.Value


                                ' Point and polygon captions take the active theme into account,
                                ' while the other listed types do not. Any layer type not listed
                                ' leaves Caption at its default.
                                Select Case oNewLayer.LayerType
                                    Case ShapeType.Point, ShapeType.Polygon
                                        .Caption = mo_Map.GetLabel(oNewLayer, oShape, mo_ActiveTheme)
                                        'Not setting Active Theme to map GetLabel, even if Active theme is available
                                    Case ShapeType.Unknown, ShapeType.DIB, ShapeType.PolygonCustom, ShapeType.PolygonBuffer
                                        .Caption = mo_Map.GetLabel(oNewLayer, oShape)
                                End Select
                                ReDim ptArray(0)

                                ' DrawPoint keeps the centroid in map coordinates. TransformPoints
                                ' then overwrites the array element in place with its screen
                                ' position, which the measuring below uses.
                                ptArray(0) = CType(oNewLayer.Records.Item(sKey), Shape).Centroid
                                'Set the DrawPoint Modified 
                                .DrawPoint = ptArray(0)
                                newMatrix.TransformPoints(ptArray)

                                sf.Alignment = StringAlignment.Center
                                sf.LineAlignment = StringAlignment.Center

                                ' Text size is measured with the picture box's Graphics and the
                                ' chosen font, centred on the screen point.
                                Using gMeasure As Graphics = mo_PicMap.CreateGraphics
                                    rcLabel.Size = gMeasure.MeasureString(oNewModifiedLabel.Caption, oFont, ptArray(0), sf)
                                End Using

                                ' Centres the label box on the screen point. For example, a point
                                ' at (100, 50) with a 40 by 12 measured size gives X = 80 and Y =
                                ' 44.
                                rcLabel.X = ptArray(0).X - rcLabel.Size.Width / 2
                                rcLabel.Y = ptArray(0).Y - rcLabel.Size.Height / 2

                                ' Both corners are converted back through mo_Map.PointToClient,
                                ' and the width and height are taken as absolute differences, so
                                ' the box keeps a positive size whichever way the conversion runs.
                                Dim ptLeft As PointF = mo_Map.PointToClient(rcLabel.Left, rcLabel.Top)
                                rcTransLabel.X = ptLeft.X
                                rcTransLabel.Y = ptLeft.Y
                                Dim ptRight As PointF = mo_Map.PointToClient(rcLabel.Left + rcLabel.Width, rcLabel.Top + rcLabel.Height)
                                rcTransLabel.Width = Math.Abs(rcTransLabel.X - ptRight.X)
                                rcTransLabel.Height = Math.Abs(rcTransLabel.Y - ptRight.Y)
                                ' Subtracting the height moves Y to the other corner. For example,
                                ' converted corner Ys of 30 and 20 give Height 10, and Y becomes
                                ' 20.
                                rcTransLabel.Y = rcTransLabel.Y - rcTransLabel.Height

                                .PlaceHolder = rcTransLabel
                            End With
                            ' Keyed by area ID, so the next Apply on this area takes the update
                            ' branch above instead of adding the label again.
                            oNewLayer.ModifiedLabels.Add(sKey, oNewModifiedLabel)
                        End If
                    Next iCount
                    ' Effect settings are written for every layer in the map, including layers
                    ' with no selected area.
                    oNewLayer.ShowLabelEffects = chklabelEffects.Checked
                    oNewLayer.LabelEffectSettings = GetLabelEffectSettings()
                Next
                sf.Dispose()
                oShape = Nothing
            Else

                ' With no option checked, every point, line and polygon layer gets the settings
                ' along with all of its custom labels.
                For Each oNewLayer In mo_Map.Layers
                    If oNewLayer.LayerType = ShapeType.Point Or oNewLayer.LayerType = ShapeType.Line Or oNewLayer.LayerType = ShapeType.Polygon Then
                        With oNewLayer
                            .LabelVisible = chkLabel.Checked
                            .LabelField = sValue
                            .LabelMultirow = chkMultipleRow.Checked
                            .LabelIndented = chkIndented.Checked
                            .LabelFont = oFont
                            .LabelColor = lblForeColor.BackColor
                            .LabelCase = cboCase.SelectedIndex
                            .LabelCharacterSpacing = nudCharacterSpacing.Value
                            Dim iom As IDictionaryEnumerator

                            iom = .ModifiedLabels.GetEnumerator

                            While iom.MoveNext
                                oNewModifiedLabel = CType(iom.Value, CustomLabel)
                                oNewModifiedLabel.Visible = .LabelVisible
                                oNewModifiedLabel.LabelField = .LabelField
                                oNewModifiedLabel.MultiRow = .LabelMultirow
                                oNewModifiedLabel.Indent = .LabelIndented
                                oNewModifiedLabel.LabelFont = .LabelFont
                                oNewModifiedLabel.ForeColor = .LabelColor
                                oNewModifiedLabel.LabelCase = cboCase.SelectedIndex
                                oNewModifiedLabel.LabelCharacterSpacing = nudCharacterSpacing.Value
                                'Setting the leaders as the Styles of the Markers
                                oNewModifiedLabel.LeaderVisible = chkLeaderLine.Checked
                                oNewModifiedLabel.LeaderColor = lblLeaderColor.BackColor
                                oNewModifiedLabel.LeaderStyle = cboLeaderStyle.SelectedIndex
                                oNewModifiedLabel.LeaderWidth = nudLeaderSize.Value
                            End While

                        End With
                    End If
                Next
            End If
            oNewLayer = Nothing
            oNewModifiedLabel = Nothing
            ' The map redraw happens for every mode-0 branch. The Legend and FeatureInfo branches
            ' below change only their objects and do not redraw here.
            mo_PicMap.Image = Nothing
            mb_Paint = True
            mo_PicMap.Refresh()
            mb_Paint = False
            SetMapImage()
            mb_Paint = False
        ElseIf mi_Mode = 1 Then
            'Label Properties for Legend
            Dim oLegend As Legend
            oLegend = Me.moLegend
            oLegend.LabelVisible = chkLabel.Checked
            ' The legend takes the same digit string built above; the leader and effect controls
            ' do not apply to it.
            oLegend.LabelField = sValue
            oLegend.LabelMultiRow = chkMultipleRow.Checked
            oLegend.LabelIndented = chkIndented.Checked
            oLegend.MarkerFont = oFont
            oLegend.Color = lblForeColor.BackColor
            oLegend = Nothing
        ElseIf mi_Mode = 2 Then
            'Label Properties for FeatureInfo
            Dim oFeatureInfo As FeatureInfo
            oFeatureInfo = Me.moFeatureInfo
            ' Only the on/off switch, font and color are stored for a FeatureInfo. The field
            ' digits in sValue are not used in this mode.
            oFeatureInfo.LabelSet = chkLabel.Checked
            oFeatureInfo.LabelFont = oFont
            oFeatureInfo.LabelColor = lblForeColor.BackColor
            oFeatureInfo = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Renders the map into a bitmap the size of the picture box, then round-trips it through PNG
    ''' in a MemoryStream to get the displayed Image.
    ''' </summary>
    Private Sub SetMapImage()
        Dim ms As New MemoryStream()
        Dim bmp As Bitmap

        bmp = New Bitmap(mo_PicMap.Width, mo_PicMap.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        mo_Map.DrawMap("", g)

        bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
        ' The stream is left open because Image.FromStream requires its stream to stay open for
        ' the lifetime of the image.
        mo_PicMap.Image = Image.FromStream(ms)

        bmp.Dispose()
        g.Dispose()

        ms = Nothing

    End Sub


    Private Sub lblForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblForeColor.Click
        ' The dialog opens on the current color. Only a non-Cancel result replaces it. The same
        ' pattern is used for the leader and effect colors.
        ClrDlg.Color = lblForeColor.BackColor
        If ClrDlg.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            lblForeColor.BackColor = ClrDlg.Color
        End If

    End Sub

    ''' <summary>
    ''' Owner-drawn leader style list. Each item is drawn as a 2-pixel line in the current leader
    ''' color, using the DashStyle whose value equals the item index. An index of -1 means there is
    ''' no item to draw.
    ''' </summary>
    Private Sub cboLeaderStyle_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboLeaderStyle.DrawItem
        If e.Index = -1 Then Exit Sub
        With e
            Dim drwPen As New Pen(lblLeaderColor.BackColor, 2)
            drwPen.DashStyle = CType(e.Index, DashStyle)

            Dim rcPic As New Rectangle()
            rcPic = .Bounds
            ' The line crosses the full item width at its vertical middle. For example, Top 20 and
            ' Height 15 give y = 20 + 15 \ 2 = 27.
            .Graphics.DrawLine(drwPen, 0, rcPic.Top + rcPic.Height \ 2, rcPic.Width + 1, rcPic.Top + rcPic.Height \ 2)
            drwPen.Dispose()
        End With

    End Sub


    Private Sub lblLeaderColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLeaderColor.Click
        ClrDlg.Color = lblLeaderColor.BackColor
        If ClrDlg.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            lblLeaderColor.BackColor = ClrDlg.Color
        End If
    End Sub

    Private Sub lblEffectColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblEffectColor.Click
        ClrDlg.Color = lblEffectColor.BackColor
        If ClrDlg.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            lblEffectColor.BackColor = ClrDlg.Color
        End If
    End Sub

    ''' <summary>
    ''' Captions and tooltips come from the language XML through GetLngStringValue, while the three
    ''' effect captions come from DILanguage. ApplyFont then applies the font settings to the whole
    ''' form.
    ''' </summary>
    Private Sub ApplyLanguageSettings()

        Dim objToopTip As System.Windows.Forms.ToolTip
        ' Load the language settings
        Dim xmlLangDoc As XmlDocument
        xmlLangDoc = GetLanguageFile()

        Me.Text = GetLngStringValue(xmlLangDoc, "LABEL")
        Me.lblApply.Text = GetLngStringValue(xmlLangDoc, "APPLYTO")
        Me.rbActiveTheme.Text = GetLngStringValue(xmlLangDoc, "ACTIVETHEME")
        Me.rbActiveLayer.Text = GetLngStringValue(xmlLangDoc, "ACTIVELAYER")
        Me.rbActiveSelection.Text = GetLngStringValue(xmlLangDoc, "ACTIVESELECTION")
        Me.chkLabel.Text = GetLngStringValue(xmlLangDoc, "LABELON")
        Me.ChkAreaId.Text = GetLngStringValue(xmlLangDoc, "AREAID")
        Me.chkAreaName.Text = GetLngStringValue(xmlLangDoc, "AREANAME")
        Me.chkDataValue.Text = GetLngStringValue(xmlLangDoc, "DATAVALUE")
        Me.chkUnit.Text = GetLngStringValue(xmlLangDoc, "UNIT")
        Me.chkSubgroup.Text = GetLngStringValue(xmlLangDoc, "SUBGROUP")
        Me.chkTimePeriod.Text = GetLngStringValue(xmlLangDoc, "TIMEPERIOD")
        Me.chkMultipleRow.Text = GetLngStringValue(xmlLangDoc, "MULTIROW")
        Me.chkIndented.Text = GetLngStringValue(xmlLangDoc, "INDENTED")
        Me.lblFontName.Text = GetLngStringValue(xmlLangDoc, "FONTNAME")
        Me.lblFontStyle.Text = GetLngStringValue(xmlLangDoc, "FONTSTYLE")
        Me.lblFontSize.Text = GetLngStringValue(xmlLangDoc, "FONTSIZE")
        Me.lblFontColor.Text = GetLngStringValue(xmlLangDoc, "COLOR")
        Me.chkLeaderLine.Text = GetLngStringValue(xmlLangDoc, "LEADERLINE")
        Me.chkWhereDataExists.Text = GetLngStringValue(xmlLangDoc, "SHOW_WHERE_DATA_EXISTS")
        ' Label Effect
        Me.lblEffects.Text = DILanguage.GetLanguageString("EFFECT_TYPE")
        Me.chklabelEffects.Text = DILanguage.GetLanguageString("EFFECTS")
        Me.lblDepth.Text = DILanguage.GetLanguageString("DEPTH")

        objToopTip = New System.Windows.Forms.ToolTip
        objToopTip.SetToolTip(Me.btnReset, GetLngStringValue(xmlLangDoc, "RESET"))
        objToopTip.SetToolTip(Me.btnApply, GetLngStringValue(xmlLangDoc, "APPLY"))
        objToopTip.SetToolTip(Me.btnOk, GetLngStringValue(xmlLangDoc, "OK"))
        objToopTip.SetToolTip(Me.btnCancel, GetLngStringValue(xmlLangDoc, "CANCEL"))

        objToopTip = Nothing
        xmlLangDoc = Nothing

        'Apply Language setting to Form 
        Call GaltaRio.UC.Common.CommonUtility.ApplyFont(Me)
    End Sub

    Private Sub cboFontName_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFontName.SelectionChangeCommitted
        ' When a different font is committed, the style list is replaced by the first column of
        ' the returned table. An empty or missing table keeps the current list.
        Dim dtFonts As DataTable = DICommon.GetFontStyle(cboFontName.Text)
        If Not IsNothing(dtFonts) AndAlso dtFonts.Rows.Count > 0 Then
            Dim oFont As FontStyle = FontStyle.Regular
            If Not IsNothing(cboFontStyle.SelectedItem) Then
                oFont = CType([Enum].Parse(GetType(FontStyle), cboFontStyle.SelectedItem.ToString(), True), FontStyle)
            End If

            cboFontStyle.Items.Clear()
            For Each dtr As DataRow In dtFonts.Rows
                cboFontStyle.Items.Add(dtr(0).ToString())
            Next

            ' Keeps the previously chosen style if the new font lists it by the same name.
            ' Otherwise the first listed style is selected.
            cboFontStyle.SelectedIndex = cboFontStyle.Items.IndexOf(oFont.ToString())
            If cboFontStyle.SelectedIndex = -1 Then
                cboFontStyle.SelectedIndex = 0
            End If
        End If


    End Sub

    ''' <summary>
    ''' Toggling the box has no immediate effect; its state is read only when Apply writes
    ''' ShowLabelWhereDataExists.
    ''' </summary>
    Private Sub chkWhereDataExists_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWhereDataExists.CheckedChanged

    End Sub

    ''' <summary>
    ''' The effect type, depth and color controls follow the checkbox. This also happens when
    ''' ApplyLabelEffectSetting changes the checkbox from code.
    ''' </summary>
    Private Sub chklabelEffects_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chklabelEffects.CheckedChanged
        cmbEffectType.Enabled = chklabelEffects.Checked
        nudDepth.Enabled = chklabelEffects.Checked
        lblEffectColor.Enabled = chklabelEffects.Checked

    End Sub

#End Region
End Class
