' Builds the source, unit and subgroup filter grids of a data-filter dialog from tables on
' goDIDataView, choosing each grid's table by a flag on moTempUserSelection.DataViewFilters. Each
' Add*Data method unbinds its grid, binds the chosen table, applies that mode's column layout and
' then refreshes the count label, so the same flag must stay unchanged across those steps.
' RowsAdded handlers colour name cells whose matching _Global column is true, and the unit button
' flips its flag, records deleted unit ids and rebuilds the unit grid. The form resets
' _ChangeRequired on load, and closing while it is still False goes through the cancel handler.
Imports GaltaRio.Lib.DI_LibSDMX
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.Utility

Partial Public Class frmDataFilters
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Private Variables"

#End Region

#Region " STEP-1 : Create Source DataTable to be Displayed in GridView "

    ''' <summary>
    ''' Read-only view of _ChangeRequired, which Load resets to False and FormClosing checks to
    ''' decide whether to run the cancel path.
    ''' </summary>
    Public ReadOnly Property ChangeRequired() As Boolean
        Get
            Return _ChangeRequired
        End Get
    End Property

#Region " (FRM) Form Events "

    Private Sub frmDataFilters_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        ' Activated fires each time the form regains focus, not only on first show, so the fade
        ' runs on every activation.
        FadeInForm(Me)
    End Sub

    Private Sub frmDataFilters_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing while no change is pending, for example from the title bar, reuses the cancel
        ' logic, which is called with Nothing for both arguments and so must not depend on sender
        ' or e.
        If _ChangeRequired = False Then
            btnCancel_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub frmDataFilters_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' Each load starts with no pending change, so a close straight after opening takes the
        ' cancel path.
        _ChangeRequired = False
        ' Mono's grids make their columns again when the form first shows, losing the styles.
        ApplySourceGridStyle() : ApplyUnitGridStyle() : ApplySubgroupGridStyle()
    End Sub

#End Region

    Private Sub AddSourceData()

        dgvSource.RowHeadersVisible = False
        dgvSource.AllowUserToOrderColumns = True

        ' Unbinding first drops the previous table's columns; if ShowSourceByIUS is False the grid
        ' is left unbound and empty.
        dgvSource.DataSource = Nothing

        If moTempUserSelection.DataViewFilters.ShowSourceByIUS = True Then
            dgvSource.DataSource = goDIDataView.IUSSource
            dgvSource.BringToFront()
        End If
        ' Tag holds the current sort direction used by the Indicator_Name header toggle; resetting
        ' it to "ASC" makes the first header click after a reload sort descending.
        dgvSource.Tag = "ASC"

        ApplySourceGridStyle()
        ShowSrcCount()
    End Sub

    ''' <summary>
    ''' Flips the Selected checkbox on a content click; Convert.ToBoolean turns a Nothing value into
    ''' False, so an unset cell becomes True. Any exception, such as from a row index of -1, is
    ''' swallowed and the cell is left unchanged.
    ''' </summary>
    Private Sub dgvSource_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSource.CellContentClick

        Try
            ' Both sides are lower-cased, so a column named "selected" or "SELECTED" is matched
            ' too.
            If dgvSource.Columns(e.ColumnIndex).Name.ToLower = "Selected".ToLower Then
                If Convert.ToBoolean(dgvSource.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) = True Then
                    dgvSource.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = False
                Else
                    dgvSource.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dgvSource_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvSource.ColumnHeaderMouseClick
        Try
            ' Only the Indicator_Name header sorts, and it orders by indicator, unit and subgroup
            ' together. With Tag "ASC" a click sorts all three descending and sets Tag to "DESC";
            ' the next click sorts ascending and sets it back. The cast requires DataSource to be
            ' a DataTable, otherwise the exception is swallowed and nothing changes.
            If dgvSource.Columns(e.ColumnIndex).Name = "Indicator_Name" Then
                Dim dv As DataView = CType(dgvSource.DataSource, DataTable).DefaultView
                If dgvSource.Tag = "ASC" Then
                    dv.Sort = String.Empty
                    dv.Sort = "Indicator_Name DESC,Unit_Name DESC,Subgroup_Val DESC"
                    dgvSource.Tag = "DESC"
                Else
                    ' Only Subgroup_Val carries "asc", but the other two keys default to
                    ' ascending, so all three sort ascending.
                    dv.Sort = "Indicator_Name,Unit_Name,Subgroup_Val asc"
                    dgvSource.Tag = "ASC"
                End If
                ' A DataTable binds through its DefaultView, so the Sort just set on that view is
                ' what the grid shows.
                dgvSource.DataSource = dv.Table
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs as rows are bound and colours a name cell with the preference colour when its paired
    ''' _Global cell is true. It must test the same ShowSourceByIUS flag that chose the bound table,
    ''' because the two modes have different columns and a missing column name throws, which the
    ''' empty catch swallows.
    ''' </summary>
    Private Sub dgvSource_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgvSource.RowsAdded
        Try
            Dim oCellStyle As DataGridViewCellStyle = New DataGridViewCellStyle
            ' GlobalColor is parsed as an HTML colour string, so a value such as "#FF0000" gives
            ' red text.
            oCellStyle.ForeColor = ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
            If moTempUserSelection.DataViewFilters.ShowSourceByIUS = True Then
                If dgvSource.Rows(e.RowIndex).Cells("Indicator_Global").Value Then
                    dgvSource.Rows(e.RowIndex).Cells("Indicator_Name").Style = oCellStyle
                End If
                If dgvSource.Rows(e.RowIndex).Cells("Unit_Global").Value Then
                    dgvSource.Rows(e.RowIndex).Cells("Unit_Name").Style = oCellStyle
                End If
                If dgvSource.Rows(e.RowIndex).Cells("Subgroup_Val_Global").Value Then
                    dgvSource.Rows(e.RowIndex).Cells("Subgroup_Val").Style = oCellStyle
                End If
                If dgvSource.Rows(e.RowIndex).Cells("IC_Global").Value Then
                    dgvSource.Rows(e.RowIndex).Cells("IC_Name").Style = oCellStyle
                End If
            Else
                If dgvSource.Rows(e.RowIndex).Cells("IC_Global").Value Then
                    dgvSource.Rows(e.RowIndex).Cells("IC_Name").Style = oCellStyle
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Lays out the source grid for the current mode. The visible columns take the lowest display
    ''' positions (Selected, then names, then IC_Name) and the id and _Global columns are hidden at
    ''' higher positions. Columns with other names fall through Case Else untouched.
    ''' </summary>
    Private Sub ApplySourceGridStyle()

        Try
            If moTempUserSelection.DataViewFilters.ShowSourceByIUS = True Then
                For lCount As Integer = 0 To dgvSource.Columns.Count - 1
                    Select Case dgvSource.Columns(lCount).Name
                        Case "IUSNId"
                            dgvSource.Columns(lCount).Visible = False
                            dgvSource.Columns(lCount).DisplayIndex = 7
                        Case "IC_NId"
                            dgvSource.Columns(lCount).Visible = False
                            dgvSource.Columns(lCount).DisplayIndex = 8
                        Case "RecommendedSource"
                            dgvSource.Columns(lCount).Visible = False
                        Case "IC_IUS_Order"
                            dgvSource.Columns(lCount).DisplayIndex = 9
                            dgvSource.Columns(lCount).Visible = False
                            dgvSource.Columns(lCount).DisplayIndex = 5
                        Case "IC_IUS_Label"
                            dgvSource.Columns(lCount).Visible = False
                            dgvSource.Columns(lCount).DisplayIndex = 6
                        Case "Selected"
                            dgvSource.Columns(lCount).Visible = True
                            dgvSource.Columns(lCount).DisplayIndex = 0
                        Case "Indicator_Name"
                            dgvSource.Columns(lCount).Visible = True
                            dgvSource.Columns(lCount).DisplayIndex = 1
                        Case "Indicator_Global"
                            dgvSource.Columns(lCount).Visible = False
                            dgvSource.Columns(lCount).DisplayIndex = 10
                        Case "Unit_Name"
                            dgvSource.Columns(lCount).Visible = True
                            dgvSource.Columns(lCount).DisplayIndex = 2
                        Case "Unit_Global"
                            dgvSource.Columns(lCount).Visible = False
                            dgvSource.Columns(lCount).DisplayIndex = 11
                        Case "Subgroup_Val"
                            dgvSource.Columns(lCount).Visible = True
                            dgvSource.Columns(lCount).DisplayIndex = 3
                        Case "Subgroup_Val_Global"
                            dgvSource.Columns(lCount).Visible = False
                            dgvSource.Columns(lCount).DisplayIndex = 12
                        Case "IC_Name"
                            dgvSource.Columns(lCount).Visible = True
                            dgvSource.Columns(lCount).DisplayIndex = 4
                        Case "IC_Global"
                            dgvSource.Columns(lCount).Visible = False
                            dgvSource.Columns(lCount).DisplayIndex = 13
                        Case Else

                    End Select
                Next
            Else

                For lCount As Integer = 0 To dgvSource.Columns.Count - 1
                    Select Case dgvSource.Columns(lCount).Name
                        Case "Selected"
                            dgvSource.Columns(lCount).Visible = True
                            dgvSource.Columns(lCount).DisplayIndex = 0
                        Case "IC_Name"
                            dgvSource.Columns(lCount).Visible = True
                            dgvSource.Columns(lCount).DisplayIndex = 1
                        Case "IC_Global"
                            dgvSource.Columns(lCount).Visible = False
                            dgvSource.Columns(lCount).DisplayIndex = 2
                        Case "IC_GId"
                            dgvSource.Columns(lCount).Visible = False
                            dgvSource.Columns(lCount).DisplayIndex = 3
                        Case "IC_NId"
                            dgvSource.Columns(lCount).Visible = False
                            dgvSource.Columns(lCount).DisplayIndex = 4
                        Case Else

                    End Select
                Next
            End If

            ' Widths are fractions of the grid width that add up to 0.99. For an 800-pixel grid
            ' this gives 24, 240, 96, 112 and 320 pixels, so 792 are used. Only Selected stays
            ' editable, so checking is the only edit the grid allows.
            If moTempUserSelection.DataViewFilters.ShowSourceByIUS = True Then
                dgvSource.Columns("Selected").HeaderText = String.Empty
                dgvSource.Columns("Selected").Width = CInt(dgvSource.Width * 0.03)
                dgvSource.Columns("Selected").ReadOnly = False
                dgvSource.Columns("Indicator_Name").HeaderText = DILanguage.GetLanguageString("INDICATOR")
                dgvSource.Columns("Indicator_Name").Width = CInt(dgvSource.Width * 0.3)
                dgvSource.Columns("Indicator_Name").ReadOnly = True
                dgvSource.Columns("Unit_Name").HeaderText = DILanguage.GetLanguageString("UNIT")
                dgvSource.Columns("Unit_Name").Width = CInt(dgvSource.Width * 0.12)
                dgvSource.Columns("Unit_Name").ReadOnly = True
                dgvSource.Columns("Subgroup_Val").HeaderText = DILanguage.GetLanguageString("SUBGROUP")
                dgvSource.Columns("Subgroup_Val").Width = CInt(dgvSource.Width * 0.14)
                dgvSource.Columns("Subgroup_Val").ReadOnly = True
                dgvSource.Columns("IC_Name").HeaderText = DILanguage.GetLanguageString("SOURCECOMMON")
                dgvSource.Columns("IC_Name").Width = CInt(dgvSource.Width * 0.4)
                dgvSource.Columns("IC_Name").ReadOnly = True
            End If

            dgvSource.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the row count next to the "AVAILABLE" label, or an empty string instead of 0 when the
    ''' grid has no rows.
    ''' </summary>
    Private Sub ShowSrcCount()

        If dgvSource.Rows.Count > 0 Then
            SetLabelPanel(lblSourceAvl, "AVAILABLE", dgvSource.Rows.Count)
        Else
            SetLabelPanel(lblSourceAvl, "AVAILABLE", "")
        End If

    End Sub
#End Region

#Region " Display Recommended Source File "

    ''' <summary>
    ''' The control is set to MultiSource before it is loaded with the working selection, connection
    ''' and queries.
    ''' </summary>
    Private Sub AddRecommendedSourceData()
        DiRecommendedSourceUIControl1.RecommendedSourceType = GaltaRio.UC.DI_UCRecommendedSourceUIControl.RecommendedSourceType.MultiSource
        DiRecommendedSourceUIControl1.LoadDIRecommendedSourceUIControl(moTempUserSelection, goDIConnection, goDIQueries)

    End Sub

#End Region

#Region " Unit Events: Methods"

#Region " (FRM) Form Events "

    ''' <summary>
    ''' Toggles whether units are listed per indicator. The button image and tooltip swap first,
    ''' then deleted unit ids are recorded while the grid still holds the old mode's rows, then the
    ''' flag flips and the grid is rebuilt. On any error the cursor is restored and the message is
    ''' shown.
    ''' </summary>
    Private Sub btnUnitIndicator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnitIndicator.Click
        Try
            moToolTip.SetToolTip(btnUnitIndicator, String.Empty)
            Cursor = Cursors.WaitCursor
            Dim oOldImage As Drawing.Image = btnUnitIndicator.Image
            ' Tag is an Object, so it is compared as a string. ActivateUnitFilter sets it, and if
            ' it were Nothing, ToString would throw into the message box.
            If btnUnitIndicator.Tag.ToString = Button.SHOW.ToString Then
                btnUnitIndicator.Tag = Button.HIDE
                btnUnitIndicator.Image = Drawing.Image.FromFile(gsFldrCommonImages & "IND_normal.png")
                moToolTip.SetToolTip(btnUnitIndicator, DILanguage.GetLanguageString("INDICATOR"))
            Else
                btnUnitIndicator.Tag = Button.SHOW
                btnUnitIndicator.Image = Drawing.Image.FromFile(gsFldrCommonImages & "IND_down.png")
                moToolTip.SetToolTip(btnUnitIndicator, DILanguage.GetLanguageString("INDICATOR"))
            End If
            ' Image.FromFile keeps the file open until the image is disposed, so the replaced
            ' image is released here after the new one is in place.
            If oOldImage IsNot Nothing Then oOldImage.Dispose()

            UpdateDeletedUnitNIds()
            ' The transformed list overwrites DeletedUnitNIds before the flag flips, so it is
            ' built against the mode the user was just viewing.
            moTempUserSelection.DataViewFilters.DeletedUnitNIds = goDIDataView.GetTransformedDeletedUnitNIDs(moTempUserSelection)

            ' Tag SHOW matches a True flag (see ActivateUnitFilter), so clicking while Tag is SHOW
            ' sets Tag to HIDE and turns the flag False, keeping button and flag in step.
            moTempUserSelection.DataViewFilters.ShowUnitByIndicator = Not moTempUserSelection.DataViewFilters.ShowUnitByIndicator

            AddUnitData()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Same count display as the source grid, with an empty string in place of zero.
    ''' </summary>
    Private Sub ShowUnitCount()

        If dgvUnit.Rows.Count > 0 Then
            SetLabelPanel(lblUnitAvl, "AVAILABLE", dgvUnit.Rows.Count)
        Else
            SetLabelPanel(lblUnitAvl, "AVAILABLE", "")
        End If
    End Sub
    ''' <summary>
    ''' Brings the button's Tag and image into line with the saved ShowUnitByIndicator flag, using
    ''' the same SHOW/True and HIDE/False pairing as the click handler.
    ''' </summary>
    Private Sub ActivateUnitFilter()

        If moTempUserSelection.DataViewFilters.ShowUnitByIndicator = True Then
            btnUnitIndicator.Tag = Button.SHOW
            btnUnitIndicator.Image = Drawing.Image.FromFile(gsFldrCommonImages & "IND_down.png")
        Else
            btnUnitIndicator.Tag = Button.HIDE
            btnUnitIndicator.Image = Drawing.Image.FromFile(gsFldrCommonImages & "IND_normal.png")
        End If
    End Sub

    ''' <summary>
    ''' Binds either the indicator-unit table or the plain unit table depending on
    ''' ShowUnitByIndicator, then lays out the columns for that mode and refreshes the count. The
    ''' layout must run after binding because the columns only exist once a table is bound.
    ''' </summary>
    Private Sub AddUnitData()

        dgvUnit.RowHeadersVisible = False
        dgvUnit.DataSource = Nothing

        If moTempUserSelection.DataViewFilters.ShowUnitByIndicator = True Then
            dgvUnit.DataSource = goDIDataView.IndicatorUnit
        Else
            dgvUnit.DataSource = goDIDataView.Units
        End If

        ApplyUnitGridStyle()
        ShowUnitCount()
    End Sub

    ''' <summary>
    ''' Lays out the unit grid for the current mode. The visible columns take the first display
    ''' positions and the id and _Global columns are hidden after them.
    ''' </summary>
    Private Sub ApplyUnitGridStyle()

        Try
            If moTempUserSelection.DataViewFilters.ShowUnitByIndicator = True Then
                For lCount As Integer = 0 To dgvUnit.Columns.Count - 1
                    Select Case dgvUnit.Columns(lCount).Name
                        Case "Selected"
                            dgvUnit.Columns(lCount).Visible = True
                            dgvUnit.Columns(lCount).DisplayIndex = 0
                        Case "Indicator_Name"
                            dgvUnit.Columns(lCount).Visible = True
                            dgvUnit.Columns(lCount).DisplayIndex = 1
                        Case "Indicator_Global"
                            dgvUnit.Columns(lCount).Visible = False
                            dgvUnit.Columns(lCount).DisplayIndex = 3
                        Case "Indicator_NId"
                            dgvUnit.Columns(lCount).Visible = False
                            dgvUnit.Columns(lCount).DisplayIndex = 4
                        Case "Unit_Name"
                            dgvUnit.Columns(lCount).Visible = True
                            dgvUnit.Columns(lCount).DisplayIndex = 2
                        Case "Unit_Global"
                            dgvUnit.Columns(lCount).Visible = False
                            dgvUnit.Columns(lCount).DisplayIndex = 5
                        Case "Unit_NId"
                            dgvUnit.Columns(lCount).Visible = False
                            dgvUnit.Columns(lCount).DisplayIndex = 6
                        Case Else

                    End Select
                Next
            Else
                For lCount As Integer = 0 To dgvUnit.Columns.Count - 1
                    Select Case dgvUnit.Columns(lCount).Name
                        Case "Selected"
                            dgvUnit.Columns(lCount).Visible = True
                            dgvUnit.Columns(lCount).DisplayIndex = 0
                        Case "Unit_Name"
                            dgvUnit.Columns(lCount).Visible = True
                            dgvUnit.Columns(lCount).DisplayIndex = 1
                        Case "Unit_Global"
                            dgvUnit.Columns(lCount).Visible = False
                            dgvUnit.Columns(lCount).DisplayIndex = 2
                        Case "Unit_NId"
                            dgvUnit.Columns(lCount).Visible = False
                            dgvUnit.Columns(lCount).DisplayIndex = 3
                        Case "Unit_GId"
                            dgvUnit.Columns(lCount).Visible = False
                            dgvUnit.Columns(lCount).DisplayIndex = 4
                        Case Else

                    End Select
                Next
            End If

            ' Widths add up to 0.995 of the grid in both modes. For a 600-pixel grid, indicator
            ' mode gives 300 and 267 for the names plus 30 for Selected; unit-only mode gives 567
            ' plus 30.
            If moTempUserSelection.DataViewFilters.ShowUnitByIndicator = True Then
                dgvUnit.Columns("Indicator_Name").HeaderText = DILanguage.GetLanguageString("INDICATOR")
                dgvUnit.Columns("Indicator_Name").Width = CInt(dgvUnit.Width * 0.5)
                dgvUnit.Columns("Indicator_Name").ReadOnly = True

                dgvUnit.Columns("Unit_Name").HeaderText = DILanguage.GetLanguageString("UNIT")
                dgvUnit.Columns("Unit_Name").Width = CInt(dgvUnit.Width * 0.445)
                dgvUnit.Columns("Unit_Name").ReadOnly = True
            Else

                dgvUnit.Columns("Unit_Name").HeaderText = DILanguage.GetLanguageString("UNIT")
                dgvUnit.Columns("Unit_Name").Width = CInt(dgvUnit.Width * 0.945)
                dgvUnit.Columns("Unit_Name").ReadOnly = True
            End If

            ' Selected is the only editable column and is set up the same way in both modes.
            dgvUnit.Columns("Selected").HeaderText = String.Empty
            dgvUnit.Columns("Selected").Width = CInt(dgvUnit.Width * 0.05)
            dgvUnit.Columns("Selected").ReadOnly = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Colours Indicator_Name or Unit_Name when its _Global cell is true. It checks the same
    ''' ShowUnitByIndicator flag that chose the table, because Indicator_Global exists only in
    ''' indicator mode and a missing column throws into the empty catch.
    ''' </summary>
    Private Sub dgvUnit_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgvUnit.RowsAdded

        Try
            Dim oCellStyle As DataGridViewCellStyle = New DataGridViewCellStyle
            oCellStyle.ForeColor = ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
            If moTempUserSelection.DataViewFilters.ShowUnitByIndicator = True Then
                If dgvUnit.Rows(e.RowIndex).Cells("Indicator_Global").Value Then
                    dgvUnit.Rows(e.RowIndex).Cells("Indicator_Name").Style = oCellStyle
                End If
                If dgvUnit.Rows(e.RowIndex).Cells("Unit_Global").Value Then
                    dgvUnit.Rows(e.RowIndex).Cells("Unit_Name").Style = oCellStyle
                End If
            Else
                If dgvUnit.Rows(e.RowIndex).Cells("Unit_Global").Value Then
                    dgvUnit.Rows(e.RowIndex).Cells("Unit_Name").Style = oCellStyle
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region " Sub Group Events: Methods "

    ''' <summary>
    ''' Syncs btnSubgroup's Tag and image with ShowSubgroupByIndicator, using the same pairing as
    ''' the unit button: SHOW with the down image when True.
    ''' </summary>
    Private Sub ActivateSubgroupFilter()

        If moTempUserSelection.DataViewFilters.ShowSubgroupByIndicator = True Then
            btnSubgroup.Tag = Button.SHOW
            btnSubgroup.Image = Drawing.Image.FromFile(gsFldrCommonImages & "IND_down.png")
        Else
            btnSubgroup.Tag = Button.HIDE
            btnSubgroup.Image = Drawing.Image.FromFile(gsFldrCommonImages & "IND_normal.png")
        End If
    End Sub

    ''' <summary>
    ''' Follows the unit grid's flow: it unbinds, binds IndicatorSubgroupVal or SubgroupVals by
    ''' ShowSubgroupByIndicator, then applies the layout and refreshes the count once the columns
    ''' exist.
    ''' </summary>
    Private Sub AddSubgroupData()

        dgvSubgroup.RowHeadersVisible = False
        dgvSubgroup.DataSource = Nothing

        If moTempUserSelection.DataViewFilters.ShowSubgroupByIndicator = True Then
            dgvSubgroup.DataSource = goDIDataView.IndicatorSubgroupVal
        Else
            dgvSubgroup.DataSource = goDIDataView.SubgroupVals
        End If

        ApplySubgroupGridStyle()
        ShowSubgroupCount()
    End Sub

#End Region

End Class
