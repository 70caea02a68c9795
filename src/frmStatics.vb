' Shows a statistics grid for the current data view, with localized text, user display preferences
' and highlighted cells. Construction sets right-to-left mirroring from gbRTL. On load,
' ApplyLanguageSettings sets the title, font, group-by prompt and tooltip, then GetStats binds the
' stats table from goDIDataView and styles both grid bands. As the grid creates each row,
' dgStats_InitializeRow recolours up to three leading cells whose global flags are set. The Cancel
' button closes the form.
Imports GaltaRio.Lib.DI_LibBAL

Public Class frmStatics

    Public Sub New()
        InitializeComponent()
        Mirrored = gbRTL
    End Sub

#Region "    Events --------------------------------------------------------------------"


    Private Sub frmStatics_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        'Set Language Setting
        ApplyLanguageSettings()
        ' Language settings run first, so the title used as the error caption in GetStats is
        ' already localized.
        GetStats()

    End Sub


#End Region

#Region " Methods --------------------------------------------------------------------- "
    Private Sub GetStats()
        Try
            ' Styling must follow binding, because the bands and columns only exist once
            ' DataSource is set. Any exception while binding or styling is shown to the user here,
            ' and the grid may stay partly styled.
            dgStats.DataSource = goDIDataView.GetStatsTable

            ApplyStatsGridStyle()

        Catch ex As Exception
            ' The form still opens after a failure, with whatever grid state was reached before
            ' the exception.
            MessageBox.Show(ex.Message, Me.Text)
        End Try

    End Sub

    Private Sub ApplyStatsGridStyle()

        ' Column widths are fractions of this value. On a 1920-pixel working area it is 1890, so
        ' Indicator_Name gets 1890 * 0.25 = 472.5, rounded to a whole pixel width.
        Dim printableWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width - 30

        Dim colWidth As Integer
        ' With a precision of 0 the loop below never runs, and the format stays "0.".
        Dim decPreField As String = "0."

        ' Builds one "#" per decimal place. A precision of 2 gives "0.##", so 3.14159 shows as
        ' 3.14.
        For colWidth = 0 To goUserPreference.DataView.DecimalPrecision - 1
            decPreField &= "#"
        Next

        With dgStats
            .Cursor = Cursors.Hand

            ' The group-by box lets users drag column headers to group rows. Its prompt text comes
            ' from ApplyLanguageSettings.
            .DisplayLayout.GroupByBox.Hidden = False
            ' Band 0 fractions add up to 0.98 of printableWidth, and band 1 fractions to 0.5.
            ' ExtendLastColumn stretches the last visible column over whatever grid width remains.
            .DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn

            Dim iBand0Idx As Integer
            Dim iBand1Idx As Integer
            ' Each named column below must exist in the bound table. A missing name throws, and
            ' the catch in GetStats reports it.
            With dgStats.DisplayLayout.Bands(0)
                .Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect

                If goUserPreference.DataView.ShowDataviewAlternateColor Then
                    .Override.RowAlternateAppearance.BackColor = System.Drawing.ColorTranslator.FromHtml(goUserPreference.DataView.DataviewAlternateColor)
                End If


                ' Every column is hidden first, so only the columns unhidden by name below are
                ' visible. Any other column in the stats table stays hidden.
                For iBand0Idx = 0 To dgStats.DisplayLayout.Bands(0).Columns.Count - 1
                    .Columns(iBand0Idx).Hidden = True
                Next

                With .Columns("Indicator_Name")
                    .Hidden = False
                    .Header.VisiblePosition = 0
                    .Width = printableWidth * 0.25
                End With

                With .Columns("Unit_Name")
                    .Hidden = False
                    .Header.VisiblePosition = 1
                    .Width = printableWidth * 0.1
                End With

                With .Columns("Subgroup_Val")
                    .Hidden = False
                    .Header.VisiblePosition = 2
                    .Width = printableWidth * 0.1
                End With

                ' Count, Minimum and Maximum are right-aligned but keep their default format. Only
                ' Mean, StandardDeviation and Variance use the decimal pattern.
                With .Columns("Count")
                    .Hidden = False
                    .Header.VisiblePosition = 3
                    .Width = printableWidth * 0.05
                    .CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                End With

                With .Columns("Minimum")
                    .Hidden = False
                    .Header.VisiblePosition = 4
                    .Width = printableWidth * 0.08
                    .CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                End With

                With .Columns("Maximum")
                    .Hidden = False
                    .Header.VisiblePosition = 5
                    .Width = printableWidth * 0.08
                    .CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                End With

                With .Columns("Mean")
                    .Hidden = False
                    .Header.VisiblePosition = 6
                    .Width = printableWidth * 0.1
                    .Format = decPreField
                    .CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                End With

                With .Columns("StandardDeviation")
                    .Hidden = False
                    .Header.VisiblePosition = 7
                    .Width = printableWidth * 0.12
                    .Format = decPreField
                    .CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                End With

                With .Columns("Variance")
                    .Hidden = False
                    .Header.VisiblePosition = 8
                    .Width = printableWidth * 0.1
                    .Format = decPreField
                    .CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                End With
            End With

            ' Bands(1) is the child level under each statistics row. It is present only when the
            ' bound data yields that second level.
            With dgStats.DisplayLayout.Bands(1)

                For iBand1Idx = 0 To .Columns.Count - 1
                    .Columns(iBand1Idx).Hidden = True
                Next

                With .Columns("TimePeriod")
                    .Hidden = False
                    .Header.VisiblePosition = 0
                    .Width = printableWidth * 0.25
                End With

                With .Columns("Area_Name")
                    .Hidden = False
                    .Header.VisiblePosition = 1
                    .Width = printableWidth * 0.1
                End With

                With .Columns("Data_Value")
                    .Hidden = False
                    .Header.VisiblePosition = 2
                    .Width = printableWidth * 0.1
                End With

                With .Columns("IC_Name")
                    .Hidden = False
                    .Header.VisiblePosition = 3
                    .Width = printableWidth * 0.05
                End With
            End With
        End With


    End Sub

    ''' <summary>
    ''' Runs for every row the grid initializes, in both bands, and only when the global-colour
    ''' preference is on.
    ''' </summary>
    Private Sub dgStats_InitializeRow(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles dgStats.InitializeRow
        Dim GlobalColor As System.Drawing.Color
        Dim iColumnIndex As Integer

        If goUserPreference.General.ShowGlobalColor = True Then
            GlobalColor = ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)

            Try
                ' Reads flags from the data row behind this grid row. The guard skips rows that
                ' have no data row behind them.
                If TypeOf e.Row.ListObject Is System.Data.DataRowView Then

                    Dim drCurrent As System.Data.DataRow
                    drCurrent = CType(e.Row.ListObject, System.Data.DataRowView).Row


                    ' Cells are taken by column index in the row's band, not by VisiblePosition.
                    ' The colour therefore falls on whichever columns hold indexes 0 to 2 in that
                    ' band.
                    For iColumnIndex = 0 To 2
                        Select Case iColumnIndex
                            Case 0 '"Indicator_Global"
                                ' If a flag column is absent from the row's table, or holds a
                                ' value CBool cannot convert, the exception skips the rest of this
                                ' row's cells.
                                If CBool(drCurrent("Indicator_Global")) Then
                                    e.Row.Cells(iColumnIndex).Appearance.ForeColor = GlobalColor
                                End If

                            Case 1 '"Unit_Global"
                                If CBool(drCurrent("Unit_Global")) Then
                                    e.Row.Cells(iColumnIndex).Appearance.ForeColor = GlobalColor
                                End If

                            Case 2 '"Subgroup_Val_Global"
                                If CBool(drCurrent("Subgroup_Val_Global")) Then
                                    e.Row.Cells(iColumnIndex).Appearance.ForeColor = GlobalColor
                                End If
                        End Select
                    Next
                End If

            Catch ex As Exception
                ' Failures go only to debug output, and the row keeps its default colours.
                Debug.Print(ex.Message)
            End Try
        End If
    End Sub

    Private Sub ApplyLanguageSettings()
        Me.Text = Utility.DILanguage.GetLanguageString("STATISTICS")
        GaltaRio.UC.Common.CommonUtility.ApplyFont(Me)

        dgStats.DisplayLayout.GroupByBox.Prompt = Utility.DILanguage.GetLanguageString("DATAGRID_GROUPBOX_PROMPT")

        ' The empty catch means a failure to clear mirroring is ignored.
        If gbRTL Then
            Me.pnlStatistics.Mirrored = True
        Else
            Try
                Me.pnlStatistics.Mirrored = False
            Catch ex As Exception

            End Try

        End If

        ' A new tooltip is created on each call. The Disposed handler disposes it together with
        ' the form.
        Dim ttCancel As New System.Windows.Forms.ToolTip
        AddHandler Me.Disposed, AddressOf ttCancel.Dispose
        With ttCancel
            .SetToolTip(btnCancel, Utility.DILanguage.GetLanguageString("CANCEL"))

        End With

    End Sub

#End Region

 
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
