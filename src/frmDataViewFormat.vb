' Edits the display layout of an UltraGrid through a settings dialog whose controls write straight
' into the grid's layout-wide Override and its first band. On load, the form uses the grid set
' through UltraGridControl, or builds a new one and loads the saved layout file into it. It then
' fills the enum combo boxes, copies the grid's current values into the controls and applies
' translated captions. The combos, check boxes, track bars, look list and appearance buttons
' change the grid at once. Apply and OK only save the whole layout to SaveLayoutLocation, and
' Restore Defaults reloads DefaultLayoutLocation and refreshes the controls. Closing never
' disposes the form: a dialog ends with a result and a modeless window is hidden, so the same
' instance and grid can be shown again.
Imports Infragistics.Win.UltraWinGrid
Imports System.Xml
''' <summary>
''' The form keeps no copy of the layout. _UltraGridControl is the single source, and the controls
''' are only a view of it that SetControlValues refreshes.
''' </summary>
Public Class frmDataViewFormat
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' At most one picker is alive at a time, because CreateAppearancePicker closes and disposes
    ''' the previous one before making the next. Every appearance button goes through it.
    ''' </summary>
    Private appearancePickerForm As frmAppearancePicker = Nothing

    ''' <summary>
    ''' The grid whose DisplayLayout every handler edits. It is Nothing until the caller sets
    ''' UltraGridControl or SetUltraGrid creates one at load, and the handlers assume it is set.
    ''' </summary>
    Private _UltraGridControl As UltraGrid
    ''' <summary>
    ''' The path that Apply and OK save the layout to, where an empty value means no save.
    ''' SetUltraGrid also reads it, but only when it has to create the grid itself.
    ''' </summary>
    Private _SaveLayoutLocation As String = String.Empty
    ''' <summary>
    ''' The layout file that Restore Defaults loads. Nothing in this class writes to it.
    ''' </summary>
    Private _DefaultLayoutLocation As String = String.Empty
    ''' <summary>
    ''' Set by ApplySettings when Save threw. btnOk reads it to keep the form open, so the user sees
    ''' the error and can retry or cancel.
    ''' </summary>
    Private _LayoutSaveFailed As Boolean = False

    'It is to store Original source DataTable of Pivot
    Private PivotOrgSrcDataTable As DataTable
    Private NewTabPage As New GaltaRio.UC.DI_UCRTLControl.RTLTabPage

    ''' <summary>
    ''' A public flag cleared at every load; nothing else in this class reads or sets it.
    ''' </summary>
    Public PivotAction As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The order matters. SetUltraGrid must run first, because InitializeControls reads Bands(0)
    ''' and DataSource from the grid. The combos must also be filled by InitializeControls before
    ''' SetControlValues sets their text to the grid's current enum names. gbResetPivotColumn is
    ''' cleared before any of this runs.
    ''' </summary>
    Private Sub frmDataViewFormat_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gbResetPivotColumn = False
        SetUltraGrid()
        InitializeControls()
        SetControlValues()
        ApplyLanguageSettings()
        PivotAction = False
    End Sub

    Private Sub frmDataViewFormat_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Overriding default FormClosing and just hiding the form, to avoid serialization problem
        ' A dialog (ShowDialog) is only hidden by its close anyway; any other close request ends
        ' here with the form hidden, so the instance and its grid reference are kept for the
        ' next showing.
        If Not Me.Modal Then
            e.Cancel = True
            CloseForm()
        End If
    End Sub

    ''' <summary>
    ''' Cancel only closes or hides the form. The handlers have already written each change into the
    ''' grid, so nothing is undone and no layout file is written.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        CloseForm()
    End Sub

    ''' <summary>
    ''' OK saves the same way Apply does, then closes only if the save did not throw. On a failure,
    ''' the error box has already been shown and the form stays open.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ApplySettings()
        If Not _LayoutSaveFailed Then
            CloseForm()
        End If
    End Sub

    ''' <summary>
    ''' Saves the current layout without closing; the changes were already live in the grid.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ApplySettings()
    End Sub

    ''' <summary>
    ''' Loads the default layout over the grid's whole DisplayLayout. When no file exists at that
    ''' path, the click does nothing.
    ''' </summary>
    Private Sub btnRestoreDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreDefaults.Click
        If System.IO.File.Exists(_DefaultLayoutLocation) = True Then
            _UltraGridControl.DisplayLayout.Load(_DefaultLayoutLocation)
            ' The controls must be re-read because loading replaces the values they were showing.
            ' Without this, the form would show stale settings that a later control event could
            ' write back.
            SetControlValues()
        End If
    End Sub

    '*** Fixed Rows Settings

    Private Sub UltraComboEditorOverrideFixedRowStyle_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ultraComboEditorOverrideFixedRowStyle.SelectedIndexChanged
        ' The selected item is a pair built by LoadEnumCombo, so ItemData holds the boxed enum
        ' value. That value is narrowed to the enum type and written to the layout-wide Override,
        ' which the grid applies at once. The two fixed-row handlers below follow the same path.
        Dim fixedRowCombo As GaltaRio.UC.Common.ValueDescriptionPair = ultraComboEditorOverrideFixedRowStyle.SelectedItem
        Dim fixedRowStyle As FixedRowStyle = fixedRowCombo.ItemData
        _UltraGridControl.DisplayLayout.Override.FixedRowStyle = fixedRowStyle
    End Sub

    Private Sub UltraComboEditorOverrideFixedRowIndicator_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ultraComboEditorOverrideFixedRowIndicator.SelectedIndexChanged
        Dim fixedRowCombo As GaltaRio.UC.Common.ValueDescriptionPair = ultraComboEditorOverrideFixedRowIndicator.SelectedItem
        Dim fixedRowStyle As FixedRowIndicator = fixedRowCombo.ItemData
        _UltraGridControl.DisplayLayout.Override.FixedRowIndicator = fixedRowStyle
    End Sub

    Private Sub UltraComboEditorOverrideFixedRowSortOrder_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ultraComboEditorOverrideFixedRowSortOrder.SelectedIndexChanged
        Dim fixedRowCombo As GaltaRio.UC.Common.ValueDescriptionPair = ultraComboEditorOverrideFixedRowSortOrder.SelectedItem
        Dim fixedRowStyle As FixedRowSortOrder = fixedRowCombo.ItemData
        _UltraGridControl.DisplayLayout.Override.FixedRowSortOrder = fixedRowStyle
    End Sub

    Private Sub UltraButtonOverrideFixedRowAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ultraButtonOverrideFixedRowAppearance.Click
        ' A fresh picker is made for every click and handed the live Appearance object of the
        ' layout Override, together with a title. Every appearance button in this form uses the
        ' same pattern.
        CreateAppearancePicker()
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.FixedRowAppearance, "Fixed Row Appearance")
    End Sub

    Private Sub UltraButtonOverrideFixedRowCellAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ultraButtonOverrideFixedRowCellAppearance.Click
        CreateAppearancePicker()
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.FixedRowCellAppearance, "Fixed Row Cell Appearance")
    End Sub

    Private Sub UltraButtonOverrideFixedRowSelectorAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ultraButtonOverrideFixedRowSelectorAppearance.Click
        CreateAppearancePicker()
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.FixedRowSelectorAppearance, "Fixed Row Selector Appearance")
    End Sub

    ''' <summary>
    ''' Edits the separator drawn for fixed rows. This button is enabled only while the separator
    ''' check box is ticked.
    ''' </summary>
    Private Sub UltraButtonSeparatorAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ultraButtonSeparatorAppearance.Click
        CreateAppearancePicker()
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.SpecialRowSeparatorAppearance, "Special Row Separator Appearance")
    End Sub

    Private Sub ultraCheckEditorSeparator_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ultraCheckEditorSeparator.CheckedChanged
        ' Ticking writes FixedRows as the whole SpecialRowSeparator value, and unticking writes
        ' Default, so any other separator flags the layout held are replaced either way. The
        ' height editor and appearance button follow the check state, so they cannot be changed
        ' while no separator is set.
        If ultraCheckEditorSeparator.Checked Then
            _UltraGridControl.DisplayLayout.Override.SpecialRowSeparator = SpecialRowSeparator.FixedRows
            ultraButtonSeparatorAppearance.Enabled = True
            ultraNumericEditorSeparatorHeight.Enabled = True

        Else
            _UltraGridControl.DisplayLayout.Override.SpecialRowSeparator = SpecialRowSeparator.Default
            ultraButtonSeparatorAppearance.Enabled = False
            ultraNumericEditorSeparatorHeight.Enabled = False
        End If
    End Sub

    Private Sub ultraNumericEditorSeparatorHeight_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ultraNumericEditorSeparatorHeight.ValueChanged
        Dim i As Integer
        Dim ov As Object
        ov = ultraNumericEditorSeparatorHeight.Value

        Try
            ' Convert.ToInt32 rounds halves to even and turns Nothing into 0. For example, 2.5
            ' gives 2 and 3.5 gives 4, while a value it cannot convert falls to the Catch.
            i = System.Convert.ToInt32(ov)
        Catch
            ' Writing -1 back raises ValueChanged again. That nested call converts -1 cleanly and
            ' passes it on to the layout.
            i = -1
            ultraNumericEditorSeparatorHeight.Value = i
        End Try

        Try
            ' If the layout refuses this height and throws, the exception is swallowed. The layout
            ' then keeps its previous height while the editor shows the new value.
            _UltraGridControl.DisplayLayout.Override.SpecialRowSeparatorHeight = i
        Catch ex As Exception
        End Try
    End Sub
    '*** Rows Settings
    Private Sub btnRowAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowAppearance.Click
        CreateAppearancePicker()
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.RowAppearance, "Row Appearance")
    End Sub

    Private Sub btnRowAlternateAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowAlternateAppearance.Click
        CreateAppearancePicker()
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.RowAlternateAppearance, "Row Alternate Appearance")
    End Sub

    Private Sub cmbRowSelectorStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRowSelectorStyle.SelectedIndexChanged
        Dim rowStyleCombo As GaltaRio.UC.Common.ValueDescriptionPair = cmbRowSelectorStyle.SelectedItem
        Dim rowStyle As RowSelectorHeaderStyle = rowStyleCombo.ItemData
        _UltraGridControl.DisplayLayout.Override.RowSelectorStyle = rowStyle
    End Sub

    Private Sub btnGroupRowAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGroupRowAppearance.Click
        CreateAppearancePicker()
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.GroupByRowAppearance, "Group Row Appearance")
    End Sub

    Private Sub btnGroupAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGroupAppearance.Click
        CreateAppearancePicker()
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.GroupByColumnHeaderAppearance, "Group Column Header Appearance")
    End Sub

    '*** Selectors Settings

    Private Sub cmbRowSelectorNumStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRowSelectorNumStyle.SelectedIndexChanged
        Dim rowStyleCombo As GaltaRio.UC.Common.ValueDescriptionPair = cmbRowSelectorNumStyle.SelectedItem
        Dim styleName As RowSelectorNumberStyle = rowStyleCombo.ItemData
        _UltraGridControl.DisplayLayout.Override.RowSelectorNumberStyle = styleName
    End Sub

    Private Sub trkRowNumbers_RowSelectorWidth_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trkRowNumbers_RowSelectorWidth.Scroll
        ' Scroll fires only when the user moves the track bar, not when SetControlValues sets
        ' Value, so loading the form does not write the width back.
        _UltraGridControl.DisplayLayout.Override.RowSelectorWidth = trkRowNumbers_RowSelectorWidth.Value
    End Sub

    Private Sub btnActiveRowAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActiveRowAppearance.Click
        CreateAppearancePicker()
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.ActiveRowAppearance, "Active Row Appearance")
    End Sub

    Private Sub btnRowSelectorAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowSelectorAppearance.Click
        CreateAppearancePicker()
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.RowSelectorAppearance, "Active Selector Appearance")
    End Sub

    '*** Header Settings
    Private Sub btnHeaderRowAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHeaderRowAppearance.Click
        CreateAppearancePicker()
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.HeaderAppearance, "Header Row Appearance")
    End Sub

    Private Sub cmbHeaderRowStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbHeaderRowStyle.SelectedIndexChanged
        Dim rowStyleCombo As GaltaRio.UC.Common.ValueDescriptionPair = cmbHeaderRowStyle.SelectedItem
        Dim rowStyle As Infragistics.Win.HeaderStyle = rowStyleCombo.ItemData
        _UltraGridControl.DisplayLayout.Override.HeaderStyle = rowStyle
    End Sub

    Private Sub trbRowSpacingBefore_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trbRowSpacingBefore.Scroll
        ' As with the selector width, only user scrolling writes here. The track bar value goes
        ' into RowSpacingBefore unchanged, while SetControlValues shows the layout's -1 as 0.
        _UltraGridControl.DisplayLayout.Override.RowSpacingBefore = trbRowSpacingBefore.Value
    End Sub

    '*** Cells Settings
    Private Sub cmbMergeCells_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMergeCells.SelectedIndexChanged
        Dim cellMergeCombo As GaltaRio.UC.Common.ValueDescriptionPair = cmbMergeCells.SelectedItem
        Dim cellmerge As MergedCellStyle = cellMergeCombo.ItemData
        _UltraGridControl.DisplayLayout.Override.MergedCellStyle = cellmerge
    End Sub

    Private Sub btnMergedCellAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMergedCellAppearance.Click
        CreateAppearancePicker()
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.MergedCellAppearance, "Merged Cell Appearance")
    End Sub

    '*** Card View Settings
    Private Sub chkCardLayout_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCardLayout.CheckedChanged
        ' Card view is applied to the first band only. The caption field is copied only when the
        ' combo has text, so turning card view on with an empty combo keeps the band's existing
        ' caption field.
        Dim ultraBand As UltraGridBand = _UltraGridControl.DisplayLayout.Bands(0)
        ultraBand.CardView = chkCardLayout.Checked
        If cmbCardCaptionField.Text.Length > 0 Then
            ultraBand.CardSettings.CaptionField = cmbCardCaptionField.Text
        End If
        EnableDisableCardControls(chkCardLayout.Checked)
    End Sub

    Private Sub cmbCardCaptionField_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCardCaptionField.SelectedIndexChanged
        ' Unlike the check box handler, this writes the combo text even when it is empty.
        _UltraGridControl.DisplayLayout.Bands(0).CardSettings.CaptionField = cmbCardCaptionField.Text
    End Sub

    Private Sub liLooks_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles liLooks.SelectedIndexChanged
        ' Any change of selection rebuilds the band's card styling from a reset; see
        ' ApplyCurrentLook.
        ApplyCurrentLook()
    End Sub

    Private Sub btnCardAreaAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCardAreaAppearance.Click
        CreateAppearancePicker()
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.CardAreaAppearance, "Card Area Appearance")
    End Sub

    Private Sub btnCardCaptionAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCardCaptionAppearance.Click
        CreateAppearancePicker()
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.CardCaptionAppearance, "Card Caption Appearance")
    End Sub

    Private Sub btnCardRowHEaderAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCardRowHEaderAppearance.Click
        CreateAppearancePicker()
        ' This opens the same HeaderAppearance object as the header row button, so edits made
        ' through either button change one setting.
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.HeaderAppearance, "Card Row Header Appearance")
    End Sub

    Private Sub btnCardRowAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCardRowAppearance.Click
        CreateAppearancePicker()
        ' This shares RowAppearance with the Rows tab's row button, so both buttons edit one
        ' setting.
        appearancePickerForm.ShowMe(_UltraGridControl.DisplayLayout.Override.RowAppearance, "Card Row Appearance")
    End Sub

    Private Sub ApplySettings()
        ' Cleared first so that a failure from an earlier Apply does not keep OK from closing
        ' after a later save succeeds.
        _LayoutSaveFailed = False
        Try
            ' Saves the grid's current layout only. Errors such as an unwritable path are
            ' reported to the user, and OK then leaves the form open.
            If _SaveLayoutLocation.Length > 0 Then
                ' Save writes the whole DisplayLayout, so edits from every tab, the look list and
                ' the card property grid go into one file.
                _UltraGridControl.DisplayLayout.Save(_SaveLayoutLocation)
            End If
        Catch ex As Exception
            _LayoutSaveFailed = True
            System.Windows.Forms.MessageBox.Show(Me, ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A dialog is ended by its result (hidden, kept): Mono leaves the other windows disabled
    ''' after a dialog that is only made invisible.
    ''' </summary>
    Private Sub CloseForm()
        ' Every path, OK included, ends a dialog with DialogResult.Cancel, so the result does not
        ' tell the caller whether the layout was saved.
        If Me.Modal Then Me.DialogResult = DialogResult.Cancel Else Me.Visible = False
    End Sub

    Private Sub SetUltraGrid()
        ' This branch runs only when no grid was supplied through UltraGridControl. A new grid is
        ' made and, if a saved layout file exists, that file is loaded into it. A supplied grid is
        ' used as it stands, without reading the file.
        If _UltraGridControl Is Nothing Then
            _UltraGridControl = New UltraGrid()

            Try
                If _SaveLayoutLocation.Length > 0 Then
                    If System.IO.File.Exists(_SaveLayoutLocation) Then
                        _UltraGridControl.DisplayLayout.Load(_SaveLayoutLocation)
                    End If
                End If
            Catch ex As Exception
                'do nothing
            End Try
        End If

    End Sub

    Private Sub SetControlValues()
        '*** Fixed Rows Settings
        ultraComboEditorOverrideFixedRowStyle.Text = _UltraGridControl.DisplayLayout.Override.FixedRowStyle.ToString()
        ultraComboEditorOverrideFixedRowIndicator.Text = _UltraGridControl.DisplayLayout.Override.FixedRowIndicator.ToString()
        ultraComboEditorOverrideFixedRowSortOrder.Text = _UltraGridControl.DisplayLayout.Override.FixedRowSortOrder.ToString()

        ' This is a flags test: FixedRows And the current value is nonzero whenever FixedRows is
        ' among the set flags. For example, FixedRows alone, or FixedRows combined with other
        ' separators, checks the box. A change of Checked raises CheckedChanged, which rewrites
        ' the separator value and enables or disables the height and appearance controls.
        ultraCheckEditorSeparator.Checked = CBool(SpecialRowSeparator.FixedRows And _UltraGridControl.DisplayLayout.Override.SpecialRowSeparator)
        ultraNumericEditorSeparatorHeight.Value = _UltraGridControl.DisplayLayout.Override.SpecialRowSeparatorHeight

        '*** Rows Settings
        '*** Selectors Settings
        cmbRowSelectorStyle.Text = _UltraGridControl.DisplayLayout.Override.RowSelectorStyle.ToString()
        cmbRowSelectorNumStyle.Text = _UltraGridControl.DisplayLayout.Override.RowSelectorNumberStyle.ToString()
        trkRowNumbers_RowSelectorWidth.Value = _UltraGridControl.DisplayLayout.Override.RowSelectorWidth

        '*** Header Settings
        cmbHeaderRowStyle.Text = _UltraGridControl.DisplayLayout.Override.HeaderStyle.ToString()
        ' The track bar shows the layout's -1 as 0; for example, -1 gives 0 and 4 stays 4. IIf
        ' evaluates both branches, which here are plain property reads.
        trbRowSpacingBefore.Value = CInt(IIf(_UltraGridControl.DisplayLayout.Override.RowSpacingBefore = -1, 0, _UltraGridControl.DisplayLayout.Override.RowSpacingBefore))
        '*** Cells Settings
        cmbMergeCells.Text = _UltraGridControl.DisplayLayout.Override.MergedCellStyle.ToString()

        '*** Card View Settings
        chkCardLayout.Checked = _UltraGridControl.DisplayLayout.Bands(0).CardView
        cmbCardCaptionField.Text = _UltraGridControl.DisplayLayout.Bands(0).CardSettings.CaptionField
    End Sub

    ''' <summary>
    ''' Fills each enum combo with the values of its enum, then points the card property grid at the
    ''' first band's CardSettings, so edits there go straight to the grid. It also keeps the grid's
    ''' DataSource as a DataTable.
    ''' </summary>
    Private Sub InitializeControls()
        '*** Fixed Rows Settings
        LoadEnumCombo(ultraComboEditorOverrideFixedRowStyle, GetType(FixedRowStyle))
        LoadEnumCombo(ultraComboEditorOverrideFixedRowIndicator, GetType(FixedRowIndicator))
        LoadEnumCombo(ultraComboEditorOverrideFixedRowSortOrder, GetType(FixedRowSortOrder))

        '*** Rows Settings
        '*** Selectors Settings
        LoadEnumCombo(cmbRowSelectorStyle, GetType(Infragistics.Win.HeaderStyle))
        LoadEnumCombo(cmbRowSelectorNumStyle, GetType(RowSelectorNumberStyle))

        '*** Header Settings
        LoadEnumCombo(cmbHeaderRowStyle, GetType(Infragistics.Win.HeaderStyle))

        '*** Cells Settings
        LoadEnumCombo(cmbMergeCells, GetType(MergedCellStyle))

        '*** Card View Settings
        pgCardSettings.SelectedObject = _UltraGridControl.DisplayLayout.Bands(0).CardSettings

        ' CType yields Nothing for an unbound grid and throws for a data source of any other type.
        PivotOrgSrcDataTable = CType(_UltraGridControl.DataSource, DataTable)
    End Sub

    ''' <summary>
    ''' The caption combo, the look list and the property grid are enabled only while card view is
    ''' on, and chkCardLayout_CheckedChanged keeps them in step.
    ''' </summary>
    Private Sub EnableDisableCardControls(ByVal bEnableMode As Boolean)
        cmbCardCaptionField.Enabled = bEnableMode
        liLooks.Enabled = bEnableMode
        pgCardSettings.Enabled = bEnableMode
    End Sub

    ''' <summary>
    ''' Every look starts from a reset: the first band's card settings, its own Override and its
    ''' header visibility go back to defaults. Themes are then turned on and the header alpha is set
    ''' to 128, so nothing from a previously chosen look carries over. Each case sets only what
    ''' differs from that baseline, and a selection outside 0 to 16, such as -1 with nothing
    ''' selected, keeps the baseline.
    ''' </summary>
    Private Sub ApplyCurrentLook()
        Dim ultraBand As UltraGridBand = _UltraGridControl.DisplayLayout.Bands(0)
        ultraBand.CardSettings.Reset()
        ' The looks write into the band's own Override, not the layout-wide Override that the
        ' combos and appearance buttons edit. This reset also clears any band-level setting, not
        ' only those a look set.
        ultraBand.Override.Reset()
        ultraBand.ResetHeaderVisible()

        ' Cases 10, 11, 15 and 16 turn themes back off after this baseline.
        _UltraGridControl.SupportThemes = True
        ultraBand.Override.HeaderAppearance.AlphaLevel = 128

        Select Case liLooks.SelectedIndex

            Case 0  'Default
                ' Each look ends by setting a label width and a card width; Default, for example,
                ' gives 85 and 140.
                ultraBand.CardSettings.LabelWidth = 85
                ultraBand.CardSettings.Width = 140

            Case 1  'Traditional
                ultraBand.CardSettings.Style = CardStyle.StandardLabels
                ultraBand.Override.CellSpacing = 0
                ultraBand.CardSettings.LabelWidth = 85
                ultraBand.CardSettings.Width = 200

            Case 2  'Fun with Gradients
                ultraBand.CardSettings.Style = CardStyle.StandardLabels
                ultraBand.Override.CellSpacing = 1

                ultraBand.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Etched

                ultraBand.Override.CardCaptionAppearance.BackColor = Color.RoyalBlue
                ultraBand.Override.CardCaptionAppearance.BackColor2 = Color.White
                ultraBand.Override.CardCaptionAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Circular
                ultraBand.Override.CardCaptionAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True

                ultraBand.Override.HeaderAppearance.BackColor = Color.WhiteSmoke

                ultraBand.Override.CellAppearance.BackColor = Color.White
                ultraBand.Override.CellAppearance.BackColor2 = Color.RoyalBlue
                ultraBand.Override.CellAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal

                ultraBand.CardSettings.LabelWidth = 85
                ultraBand.CardSettings.Width = 200

            Case 3  'Fun with Gradients 2
                ultraBand.CardSettings.Style = CardStyle.StandardLabels
                ultraBand.Override.CellSpacing = 1

                ultraBand.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None

                ultraBand.Override.CardCaptionAppearance.TextHAlign = Infragistics.Win.HAlign.Left
                ultraBand.Override.CardCaptionAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                ultraBand.Override.CardCaptionAppearance.ForeColor = Color.Lavender

                ultraBand.Override.HeaderAppearance.BackColor = Color.LightSteelBlue
                ultraBand.Override.HeaderAppearance.BackColor2 = Color.Lavender
                ultraBand.Override.HeaderAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal
                ultraBand.Override.HeaderAppearance.TextHAlign = Infragistics.Win.HAlign.Right

                ultraBand.CardSettings.LabelWidth = 85
                ultraBand.CardSettings.Width = 200

            Case 4  'Fun with Gradients 3
                ultraBand.CardSettings.Style = CardStyle.StandardLabels
                ultraBand.Override.CellSpacing = 1
                ultraBand.Override.CardSpacing = 10
                ultraBand.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dashed

                ultraBand.Override.CardCaptionAppearance.BackColor = Color.LightSeaGreen
                ultraBand.Override.CardCaptionAppearance.BackColor2 = Color.Turquoise
                ultraBand.Override.CardCaptionAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Circular
                ultraBand.Override.CardCaptionAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True

                ultraBand.Override.HeaderAppearance.BackColor = Color.PaleTurquoise
                ultraBand.Override.HeaderAppearance.BackColor2 = Color.DarkTurquoise
                ultraBand.Override.HeaderAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Rectangular
                ultraBand.Override.HeaderAppearance.TextHAlign = Infragistics.Win.HAlign.Right

                ultraBand.Override.CellAppearance.BackColor = Color.White
                ultraBand.Override.CellAppearance.BackColor2 = Color.Gainsboro
                ultraBand.Override.CellAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Rectangular

                ultraBand.CardSettings.LabelWidth = 85
                ultraBand.CardSettings.Width = 200

            Case 5  'Corporate
                ultraBand.Override.CellSpacing = 1
                ultraBand.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.RaisedSoft
                ultraBand.Override.CardSpacing = 10
                ultraBand.Override.HeaderAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                ultraBand.Override.HeaderAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                ultraBand.Override.CellAppearance.BackColor = Color.WhiteSmoke
                ultraBand.CardSettings.LabelWidth = 95
                ultraBand.CardSettings.Width = 140

            Case 6  '3D
                ultraBand.CardSettings.Style = CardStyle.StandardLabels
                ultraBand.Override.CellSpacing = 1
                ultraBand.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Raised
                ultraBand.Override.BorderStyleCardArea = Infragistics.Win.UIElementBorderStyle.Etched
                ultraBand.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.InsetSoft
                ultraBand.Override.CardSpacing = 10
                ultraBand.Override.HeaderAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                ultraBand.CardSettings.LabelWidth = 85
                ultraBand.CardSettings.Width = 200

            Case 7  'Conservative
                ultraBand.Override.CellSpacing = 1
                ultraBand.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
                ultraBand.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
                ultraBand.Override.CardCaptionAppearance.BackColor = Color.DarkGoldenrod
                ultraBand.Override.CardCaptionAppearance.FontData.SizeInPoints = 10
                ultraBand.Override.CellAppearance.BackColor = Color.Ivory
                ultraBand.CardSettings.LabelWidth = 95
                ultraBand.CardSettings.Width = 140

            Case 8  'High Contrast - Green
                ultraBand.Override.CellSpacing = 1
                ultraBand.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dashed
                ultraBand.Override.HeaderAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                ultraBand.Override.HeaderAppearance.BackColor = Color.Black
                ultraBand.Override.HeaderAppearance.ForeColor = Color.Lime
                ultraBand.Override.CardCaptionAppearance.BackColor = Color.LimeGreen
                ultraBand.Override.CardCaptionAppearance.ForeColor = Color.Black
                ultraBand.Override.CellAppearance.BackColor = Color.Black
                ultraBand.Override.CellAppearance.ForeColor = Color.Lime
                ultraBand.CardSettings.LabelWidth = 95
                ultraBand.CardSettings.Width = 140

            Case 9  'Borders
                ultraBand.Override.CellSpacing = 0
                ultraBand.Override.CardSpacing = 0
                ultraBand.Override.BorderStyleCardArea = Infragistics.Win.UIElementBorderStyle.None
                ultraBand.Override.BorderStyleHeader = Infragistics.Win.UIElementBorderStyle.Solid
                ultraBand.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid
                ultraBand.Override.CellAppearance.BackColor2 = Color.Gainsboro
                ultraBand.Override.CellAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
                ultraBand.CardSettings.LabelWidth = 95
                ultraBand.CardSettings.Width = 140

            Case 10  'Borders 2
                ultraBand.CardSettings.Style = CardStyle.StandardLabels
                _UltraGridControl.SupportThemes = False
                ultraBand.Override.CellSpacing = 0
                ultraBand.Override.CardSpacing = 3
                ultraBand.Override.BorderStyleCardArea = Infragistics.Win.UIElementBorderStyle.None
                ultraBand.Override.BorderStyleHeader = Infragistics.Win.UIElementBorderStyle.Solid
                ultraBand.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid
                ' Header visibility was reset above, so only looks 10, 13 and 15 show the band
                ' header.
                ultraBand.HeaderVisible = True
                ultraBand.Override.CellAppearance.BackColor2 = Color.Gainsboro
                ultraBand.Override.CellAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
                ultraBand.CardSettings.LabelWidth = 85
                ultraBand.CardSettings.Width = 200

            Case 11  'Borders 3
                ultraBand.CardSettings.Style = CardStyle.StandardLabels
                _UltraGridControl.SupportThemes = False
                ultraBand.Override.CellSpacing = 1
                ultraBand.Override.CardSpacing = 0
                ultraBand.Override.BorderStyleCardArea = Infragistics.Win.UIElementBorderStyle.None
                ultraBand.Override.BorderStyleHeader = Infragistics.Win.UIElementBorderStyle.None
                ultraBand.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid
                ultraBand.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
                ultraBand.Override.CellAppearance.BackColor2 = Color.Gainsboro
                ultraBand.Override.CellAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
                ultraBand.Override.HeaderAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                ultraBand.CardSettings.LabelWidth = 85
                ultraBand.CardSettings.Width = 200

            Case 12  'Borders 4
                ultraBand.Override.CellSpacing = 1
                ultraBand.Override.CardSpacing = 2
                ultraBand.Override.BorderStyleCardArea = Infragistics.Win.UIElementBorderStyle.None
                ultraBand.Override.BorderStyleHeader = Infragistics.Win.UIElementBorderStyle.RaisedSoft
                ultraBand.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
                ultraBand.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
                ultraBand.Override.CellAppearance.BackColor2 = Color.Gainsboro
                ultraBand.Override.CellAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
                ultraBand.CardSettings.LabelWidth = 95
                ultraBand.CardSettings.Width = 140

            Case 13  'Borders 5
                ultraBand.CardSettings.Style = CardStyle.StandardLabels
                ultraBand.Override.CellSpacing = 1
                ultraBand.Override.CardSpacing = 2
                ' Only this look hides card captions; for the other looks, the reset above
                ' restores them.
                ultraBand.CardSettings.ShowCaption = False
                ultraBand.HeaderVisible = True
                ultraBand.Override.BorderStyleCardArea = Infragistics.Win.UIElementBorderStyle.RaisedSoft
                ultraBand.Override.BorderStyleHeader = Infragistics.Win.UIElementBorderStyle.RaisedSoft
                ultraBand.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
                ultraBand.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Solid
                ultraBand.Override.CellAppearance.BackColor2 = Color.Gainsboro
                ultraBand.Override.CellAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
                ultraBand.CardSettings.LabelWidth = 85
                ultraBand.CardSettings.Width = 200

            Case 14  'Borders 6
                ultraBand.CardSettings.Style = CardStyle.StandardLabels
                ultraBand.Override.CellSpacing = 1
                ultraBand.Override.CardSpacing = 5
                ultraBand.Override.BorderStyleCardArea = Infragistics.Win.UIElementBorderStyle.Solid
                ultraBand.Override.BorderStyleHeader = Infragistics.Win.UIElementBorderStyle.None
                ultraBand.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid
                ultraBand.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
                ultraBand.Override.RowAppearance.BackColor = Color.Transparent
                ultraBand.Override.HeaderAppearance.BackColor = Color.Transparent
                ultraBand.Override.CellAppearance.BorderColor = Color.Blue
                ultraBand.Override.CardAreaAppearance.BackColor = Color.White
                ultraBand.Override.CardAreaAppearance.BackColor2 = Color.SkyBlue
                ultraBand.Override.CardAreaAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.VerticalBump
                ultraBand.CardSettings.LabelWidth = 85
                ultraBand.CardSettings.Width = 200

            Case 15  'Borders 7
                ultraBand.Override.CellSpacing = 0
                ultraBand.Override.CardSpacing = 5
                _UltraGridControl.SupportThemes = False
                ultraBand.Override.BorderStyleCardArea = Infragistics.Win.UIElementBorderStyle.None
                ultraBand.Override.BorderStyleHeader = Infragistics.Win.UIElementBorderStyle.Solid
                ultraBand.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid
                ultraBand.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Solid
                ultraBand.Override.HeaderAppearance.BackColor = Color.PaleTurquoise
                ultraBand.HeaderVisible = True
                ultraBand.Override.CardCaptionAppearance.BackColor = Color.DarkTurquoise
                ultraBand.Override.CardCaptionAppearance.ForeColor = Color.DarkBlue
                ultraBand.Override.CardCaptionAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                ultraBand.CardSettings.LabelWidth = 95
                ultraBand.CardSettings.Width = 140

            Case 16  'Techno
                ultraBand.Override.CellSpacing = 1
                ultraBand.Override.CardSpacing = 5
                _UltraGridControl.SupportThemes = False
                ultraBand.Override.BorderStyleCardArea = Infragistics.Win.UIElementBorderStyle.None
                ultraBand.Override.BorderStyleHeader = Infragistics.Win.UIElementBorderStyle.Dotted
                ultraBand.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
                ultraBand.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Solid
                ultraBand.Override.HeaderAppearance.BackColor = Color.Silver
                ultraBand.Override.HeaderAppearance.BackColor2 = Color.White
                ultraBand.Override.HeaderAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical
                ultraBand.Override.CardAreaAppearance.BackColor = Color.LightGray
                ultraBand.Override.CardCaptionAppearance.BackColor = Color.DarkGray
                ultraBand.Override.CardCaptionAppearance.BackColor2 = Color.White
                ultraBand.Override.CardCaptionAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Rectangular
                ultraBand.Override.CardCaptionAppearance.ForeColor = Color.Black
                ultraBand.Override.SelectedCardCaptionAppearance.ForeColor = Color.Black
                ultraBand.Override.CellAppearance.BackColor = Color.White
                ultraBand.Override.CellAppearance.BackColor2 = Color.DarkGray
                ultraBand.Override.CellAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
                ultraBand.Override.CellAppearance.ForeColor = Color.Black
                ultraBand.CardSettings.LabelWidth = 95
                ultraBand.CardSettings.Width = 140
        End Select
    End Sub

    ''' <summary>
    ''' Clears the combo, then adds one pair per value of enumType, pairing the value's name with
    ''' the boxed value. The selection handlers read that value back from ItemData. Calling the
    ''' method again rebuilds the list rather than appending to it.
    ''' </summary>
    Private Sub LoadEnumCombo(ByVal ultraCombo As System.Windows.Forms.ComboBox, ByVal enumType As Type)
        Dim tmpEnum As [Enum]
        ultraCombo.Items.Clear()
        ' Enum.GetValues returns the values sorted by their numeric value, so the list follows
        ' that order rather than declaration order.
        For Each tmpEnum In System.Enum.GetValues(enumType)
            ultraCombo.Items.Add(New GaltaRio.UC.Common.ValueDescriptionPair(tmpEnum.ToString, tmpEnum))
        Next
    End Sub

    ''' <summary>
    ''' Closes and disposes any previous picker before making a new one, so a picker left open from
    ''' an earlier click goes away.
    ''' </summary>
    Private Sub CreateAppearancePicker()
        If Not (appearancePickerForm Is Nothing) Then
            appearancePickerForm.Close()
            appearancePickerForm.Dispose()
        End If

        appearancePickerForm = New frmAppearancePicker()
    End Sub

    ''' <summary>
    ''' This must be set before the form loads for the dialog to edit the caller's grid; if it is
    ''' left unset, load creates a grid of its own. The property holds the reference, so every
    ''' change lands in the grid passed in.
    ''' </summary>
    Public Property UltraGridControl() As Infragistics.Win.UltraWinGrid.UltraGrid
        Get
            Return _UltraGridControl
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinGrid.UltraGrid)
            _UltraGridControl = Value
        End Set
    End Property

    ''' <summary>
    ''' Read at load, but only when the form creates its own grid, and again at every Apply or OK.
    ''' An empty path turns saving off.
    ''' </summary>
    Public Property SaveLayoutLocation() As String
        Get
            Return _SaveLayoutLocation
        End Get
        Set(ByVal Value As String)
            _SaveLayoutLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the Restore Defaults button reads this path.
    ''' </summary>
    Public Property DefaultLayoutLocation() As String
        Get
            Return _DefaultLayoutLocation
        End Get
        Set(ByVal Value As String)
            _DefaultLayoutLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads the language document once and reuses it for every lookup of tooltips, labels and tab
    ''' titles by key. Several controls share a key, such as ROW, STYLE and APPEARANCE.
    ''' </summary>
    Private Sub ApplyLanguageSettings()
        Dim xmlDoc As XmlDocument = GetLanguageFile()

        ToolTip1.SetToolTip(btnOk, GetLngStringValue(xmlDoc, ("OK")))
        ToolTip1.SetToolTip(btnCancel, GetLngStringValue(xmlDoc, ("CANCEL")))
        ToolTip1.SetToolTip(btnApply, GetLngStringValue(xmlDoc, ("APPLY")))
        ToolTip1.SetToolTip(btnMergedCellAppearance, GetLngStringValue(xmlDoc, ("APPEARANCE")))
        ToolTip1.SetToolTip(btnCardAreaAppearance, GetLngStringValue(xmlDoc, ("AREA")))
        ToolTip1.SetToolTip(btnCardCaptionAppearance, GetLngStringValue(xmlDoc, ("CAPTION")))

        ToolTip1.SetToolTip(btnRestoreDefaults, GetLngStringValue(xmlDoc, ("RESTORE_DEFAULT")))

        ToolTip1.SetToolTip(ultraButtonOverrideFixedRowSelectorAppearance, GetLngStringValue(xmlDoc, ("SELECTOR")))
        ToolTip1.SetToolTip(ultraButtonOverrideFixedRowAppearance, GetLngStringValue(xmlDoc, ("ROW")))
        ToolTip1.SetToolTip(ultraButtonOverrideFixedRowCellAppearance, GetLngStringValue(xmlDoc, ("CELL")))
        ToolTip1.SetToolTip(ultraButtonSeparatorAppearance, GetLngStringValue(xmlDoc, ("SEPARATOR")))

        ToolTip1.SetToolTip(btnRowAppearance, GetLngStringValue(xmlDoc, ("ROW")))
        ToolTip1.SetToolTip(btnRowAlternateAppearance, GetLngStringValue(xmlDoc, ("ALTERNATE_ROW")))
        ToolTip1.SetToolTip(btnActiveRowAppearance, GetLngStringValue(xmlDoc, ("ACTIVE_ROW")))
        ToolTip1.SetToolTip(btnGroupRowAppearance, GetLngStringValue(xmlDoc, ("GROUP_ROW_HEADER")))
        ToolTip1.SetToolTip(btnGroupAppearance, GetLngStringValue(xmlDoc, ("GROUP_COLUMN_HEADER")))
        ToolTip1.SetToolTip(btnRowSelectorAppearance, GetLngStringValue(xmlDoc, ("ROW_SELECTOR")))

        ToolTip1.SetToolTip(btnCardRowAppearance, GetLngStringValue(xmlDoc, ("ROW")))
        ToolTip1.SetToolTip(btnCardRowHEaderAppearance, GetLngStringValue(xmlDoc, ("DX_FG_HEADERS")))

        ToolTip1.SetToolTip(btnHeaderRowAppearance, GetLngStringValue(xmlDoc, ("HEADER_ROW_APPEARANCE")))

        lblFixedRowStyle.Text = GetLngStringValue(xmlDoc, ("STYLE"))
        lblFixedRowSortOrder.Text = GetLngStringValue(xmlDoc, ("SORT"))
        lblInterfaceLanguage.Text = GetLngStringValue(xmlDoc, ("APPEARANCE"))
        lblRowAppearance.Text = GetLngStringValue(xmlDoc, ("APPEARANCE"))
        lblSelectorStyle.Text = GetLngStringValue(xmlDoc, ("STYLE"))
        lblSelectorAppearance.Text = GetLngStringValue(xmlDoc, ("APPEARANCE"))
        lblHeaderStyle.Text = GetLngStringValue(xmlDoc, ("STYLE"))
        lblHeaderAppearance.Text = GetLngStringValue(xmlDoc, ("APPEARANCE"))

        lblCardViewCaption.Text = GetLngStringValue(xmlDoc, ("CAPTION"))
        lblCardViewStyle.Text = GetLngStringValue(xmlDoc, ("STYLE"))
        lblCardViewSettings.Text = GetLngStringValue(xmlDoc, ("SETTINGS"))
        lblCardViewAppearance.Text = GetLngStringValue(xmlDoc, ("APPEARANCE"))

        lblRow.Text = GetLngStringValue(xmlDoc, ("ROW"))
        lblFixedRowIndicator.Text = GetLngStringValue(xmlDoc, ("SELECTOR"))
        ultraCheckEditorSeparator.Text = GetLngStringValue(xmlDoc, ("DISPLAY_FIXED_ROW_SEPARATOR"))
        lblSeperatorHeight.Text = GetLngStringValue(xmlDoc, ("HEIGHT"))

        lblRowSpacingBefore.Text = GetLngStringValue(xmlDoc, ("SPACING"))

        lblSelectorRow.Text = GetLngStringValue(xmlDoc, ("ROW"))
        lblRowSelectorNumStyle.Text = GetLngStringValue(xmlDoc, ("SELECTOR_NUMBER"))
        lblSelectorWidth.Text = GetLngStringValue(xmlDoc, ("WIDTH"))

        lblMergeCells.Text = GetLngStringValue(xmlDoc, ("MERGE_CELLS"))

        chkCardLayout.Text = GetLngStringValue(xmlDoc, ("CARD_LAYOUT"))

        ' Tab pages are addressed by index, so the first four must stay in this order: fixed rows,
        ' rows, cells, card view.
        RtlTabControl1.TabPages(1).Text = GetLngStringValue(xmlDoc, ("ROWS"))
        RtlTabControl1.TabPages(0).Text = GetLngStringValue(xmlDoc, ("FIXED_ROWS"))
        RtlTabControl1.TabPages(2).Text = GetLngStringValue(xmlDoc, ("CELLS"))
        RtlTabControl1.TabPages(3).Text = GetLngStringValue(xmlDoc, ("CARD_VIEW"))

        'Name the Pivot Table page when it is present
        If Not (RtlTabControl1.TabPages.Count < 5) Then
            RtlTabControl1.TabPages(4).Text = GetLngStringValue(xmlDoc, ("PIVOT_TABLE"))
        End If

        ' The inner tab control needs its three pages in this order: row, selector, headers.
        RtlTabControl2.TabPages(0).Text = GetLngStringValue(xmlDoc, ("ROW"))
        RtlTabControl2.TabPages(1).Text = GetLngStringValue(xmlDoc, ("SELECTOR"))
        RtlTabControl2.TabPages(2).Text = GetLngStringValue(xmlDoc, ("DX_FG_HEADERS"))

    End Sub
End Class
