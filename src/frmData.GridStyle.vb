' Styles the data-view UltraGrid of this form and handles the menu commands that change which of
' its columns show. ApplyGridStyle builds a comma-separated column order from the user's data-view
' fields. It first sets visibility by column key, then places, shows and sizes the columns named
' in that order, with widths taken as shares of the primary screen's working width.
' ApplyGridSelections reloads a saved layout file and turns on filtering and summaries only when
' the view has a single page. The menu handlers flip their item's Checked state and show or hide
' the denominator or subgroup detail columns, or switch auto filtering. GetIcon caches images per
' element id and type for JET connections, and the methods share goUserPreference,
' goDIDataView.SubgroupInfo and the menu check states.
#Region "Imports"

#Region "References"

Imports System.IO
Imports System.Drawing.Text

Imports GaltaRio.Lib
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Toolbar
Imports GaltaRio.Lib.DI_LibBAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Data
Imports GaltaRio.Lib.DI_LibBAL.Language.MultiLanguage

Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.DataSelectionWizard
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.DIChart
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.DIMap
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.DITable

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinGrid.ExcelExport

#End Region

#End Region

Partial Public Class frmData
    Inherits UC.DI_UCRTLControl.RTLForm

#Region " Class Member Declarations "

#End Region

    ''' <summary>
    ''' The dgdata parameter shadows the form's field, so every dgdata inside this method is the
    ''' grid that was passed in. Any exception is shown to the user and leaves the grid partly styled.
    ''' </summary>
    Public Sub ApplyGridStyle(ByRef dgdata As UltraGrid)
        Try
            Dim arrColumns() As String
            Dim intTotalColunms As Integer

            ' The width budget in pixels is the primary screen's working width less 46. For
            ' example, 1920 gives 1874, so a column set to 7.5 percent gets 140.55, which becomes
            ' 141 when stored in the integer Width.
            intTotalColunms = (Screen.PrimaryScreen.WorkingArea.Width) - 30 - 16
            Dim strColumnOrder As String = String.Empty

            With dgdata

                ' Fields whose FieldID starts with "CLS" are left out, and a comma goes only
                ' between entries. For example, Area_Name, CLS_1 and Data_Value give
                ' "Area_Name,Data_Value".
                For Each o As TableGraph.Field In goUserPreference.DataView.Fields.Rows
                    If Not o.FieldID.StartsWith("CLS") Then
                        If Not String.IsNullOrEmpty(strColumnOrder) Then strColumnOrder &= ","
                        strColumnOrder &= o.FieldID
                    End If
                Next

                'Need to add Denominator Column after Value column coz Subgroup is equal to Total only
                strColumnOrder = strColumnOrder.Replace("Data_Value", "Data_Value,Data_Denominator")

                ' Replace works on substrings, so each occurrence of these prefixes anywhere in
                ' the order string is swapped for the matching metadata field list from the
                ' preferences.
                strColumnOrder = strColumnOrder.Replace("MD_IND_", goUserPreference.DataView.MetadataIndicatorField)
                strColumnOrder = strColumnOrder.Replace("MD_AREA_", goUserPreference.DataView.MetadataAreaField)
                strColumnOrder = strColumnOrder.Replace("MD_SRC_", goUserPreference.DataView.MetadataSourceField)

                ' The IC fields are appended last, so they take the rightmost visible positions.
                If Not String.IsNullOrEmpty(goUserPreference.DataView.ICFields) Then strColumnOrder &= "," & goUserPreference.DataView.ICFields

                ' The subgroup dimension names are inserted right after "Subgroup_Val", and 12 is
                ' the length of that text. For example, "Area_Name,Subgroup_Val,Data_Value" with
                ' the names Sex and Age becomes "Area_Name,Subgroup_Val,Sex,Age,Data_Value".
                If strColumnOrder.IndexOf("Subgroup_Val") > -1 Then
                    Dim strSubgroupheaderinfo As String = String.Empty
                    Dim r As DataRow
                    For Each r In goDIDataView.SubgroupInfo.Rows
                        strSubgroupheaderinfo += "," & r.Item("Name".ToString)
                    Next

                    If Not String.IsNullOrEmpty(strSubgroupheaderinfo) Then
                        strColumnOrder = strColumnOrder.Insert(strColumnOrder.IndexOf("Subgroup_Val") + 12, strSubgroupheaderinfo)
                        'Enable the ExpandSubgroup Menu on every time load. Coz Status will pick from the layout file 
                        mnuExpandSubgroup.Enabled = True
                    End If
                Else
                    ' With no Subgroup_Val in the order there are no subgroup detail columns to
                    ' expand, so the menu is disabled.
                    mnuExpandSubgroup.Enabled = False
                End If

                ' The index of each name in this array sets its visible position in the second
                ' pass.
                arrColumns = Split(strColumnOrder, ",")

                With .DisplayLayout.Bands(0)
                    Dim s As String
                    Dim i As Integer
                    ' The first pass sets the visibility of each band 0 column by its key. Id and
                    ' lookup columns are hidden, the IC order and label columns follow
                    ' ShowRecommendedSourceColor, and every other key is shown. The later loops
                    ' show some of the hidden columns again.
                    For i = 0 To .Columns.Count - 1
                        s = .Columns(i).Header.Column.Key
                        Select Case s
                            Case "Data_NId", "IUSNId", "Data_Value", "Data_Denominator", "FootNote_NId"
                                .Columns(i).Hidden = True
                            Case "IC_IUS_Order", "IC_IUS_Label"
                                .Columns(i).Hidden = Not goUserPreference.General.ShowRecommendedSourceColor
                            Case "Indicator_NId", "Indicator_GId", "Indicator_Name", "Indicator_Global"
                                .Columns(i).Hidden = True
                            Case "Unit_GId", "Unit_NId", "Unit_Name", "Unit_Global"
                                .Columns(i).Hidden = True
                            Case "Subgroup_Val_NId", "Subgroup_Val_GId", "Subgroup_Val"
                                .Columns(i).Hidden = True
                            Case "TimePeriod_NId", "TimePeriod", "TimePeriodStartDate", "TimePeriodEndDate"
                                .Columns(i).Hidden = True
                            Case "Area_NId", "Area_Parent_NId", "Area_ID", "Area_Name", "Area_Global", "Area_Level"
                                .Columns(i).Hidden = True
                            Case "IC_NId", "IC_Name", "IC_Global"
                                .Columns(i).Hidden = True
                            Case "Selected"
                                .Columns(i).Hidden = True
                            Case "DataType"
                                .Columns(i).Hidden = True
                            Case "NumericData"
                                .Columns(i).Hidden = True
                            Case "TextualData"
                                .Columns(i).Hidden = True
                            Case "IUSNId_IC_NId"
                                .Columns(i).Hidden = True
                                'Add some special columns
                            Case "Indicator_NId_Unit_NId"
                                .Columns(i).Hidden = True
                            Case "Indicator_NId_Subgroup_Val_NId"
                                .Columns(i).Hidden = True
                            Case "Subgroup_Val_Global"
                                .Columns(i).Hidden = True
                            Case Else
                                .Columns(i).Hidden = False
                        End Select
                    Next

                    ' Each SubgroupInfo row names four columns of one subgroup dimension. All four
                    ' are hidden here, and the Name column may be shown again in the second pass
                    ' according to mnuExpandSubgroup.
                    Dim dr As DataRow
                    For Each dr In goDIDataView.SubgroupInfo.Rows
                        ' Every column named in SubgroupInfo must exist in band 0. Otherwise
                        ' Item throws, and the Catch ends the method with the remaining
                        ' styling not applied.
                        .Columns.Item(dr.Item("NId")).Hidden = True
                        .Columns.Item(dr.Item("Name")).Hidden = True
                        .Columns.Item(dr.Item("GId")).Hidden = True
                        .Columns.Item(dr.Item("Global")).Hidden = True
                    Next

                    ' "Selected" was hidden in the first pass. Here it is shown again, pinned at
                    ' position 0, 15 pixels wide, with no caption and no row filter. If the band
                    ' has no such column, the Catch ends the method at this point.
                    dgdata.DisplayLayout.Bands(0).Columns("Selected").Header.VisiblePosition = 0
                    dgdata.DisplayLayout.Bands(0).Columns("Selected").Hidden = False
                    dgdata.DisplayLayout.Bands(0).Columns("Selected").Width = 15
                    dgdata.DisplayLayout.Bands(0).Columns("Selected").Header.Caption = ""
                    dgdata.DisplayLayout.Bands(0).Columns("Selected").AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False

                    With dgdata
                        ' The alternate row color comes from an HTML color string in the
                        ' preferences. When it is off, the color is set with alpha 0, which is
                        ' fully transparent.
                        If goUserPreference.DataView.ShowDataviewAlternateColor Then
                            .DisplayLayout.Override.RowAlternateAppearance.BackColor = ColorTranslator.FromHtml(goUserPreference.DataView.DataviewAlternateColor)
                        Else
                            .DisplayLayout.Override.RowAlternateAppearance.BackColor = Color.FromArgb(0, 0, 0, 0)
                        End If

                        ' These layout-wide settings are applied on each call, after the
                        ' per-column visibility is set.
                        .DisplayLayout.MaxRowScrollRegions = 4
                        .DisplayLayout.AutoFitStyle = AutoFitStyle.ExtendLastColumn
                        .DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True
                        .DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect
                    End With


                    ' In the second pass, each ordered name that exists in band 0 gets position
                    ' index + 1, so it comes after "Selected" at 0. Its header Tag keeps its key.
                    ' Array.IndexOf returns the first match, so a repeated name gets the position
                    ' of its first entry.
                    For Each s In arrColumns
                        If .Columns.Exists(s) Then
                            .Columns(s).Header.VisiblePosition = Array.IndexOf(arrColumns, s) + 1
                            .Columns(s).Header.Tag = s


                            'MD_HEADER 
                            If s.StartsWith("MD_") Then
                                .Columns(s).Hidden = False
                                .Columns(s).Width = (intTotalColunms * 7.5 / 100)
                            End If

                            If s.StartsWith("CLS_") Then
                                .Columns(s).Hidden = False
                                .Columns(s).Width = (intTotalColunms * 7.5 / 100)
                            End If


                            ' This scan finds the column whose key equals s and applies that key's
                            ' width. Exists has already matched, so the scan always finds it, and
                            ' Exit For stops it at the first match. For example, with a budget of
                            ' 1874, Indicator_Name gets 23 percent, which is 431.02, so 431
                            ' pixels.
                            For i = 0 To .Columns.Count - 1
                                If .Columns(i).Header.Column.Key = s Then
                                    Select Case s
                                        Case "TimePeriod"
                                            .Columns(s).Hidden = False
                                            .Columns(s).Width = (intTotalColunms * 7.5 / 100)

                                        Case "Area_ID"
                                            .Columns(s).Hidden = False
                                            .Columns(s).Width = (intTotalColunms * 6 / 100)

                                        Case "Area_Name"
                                            .Columns(s).Hidden = False
                                            .Columns(s).Width = (intTotalColunms * 15 / 100)

                                        Case "Indicator_Name"
                                            .Columns(s).Hidden = False
                                            .Columns(s).Width = (intTotalColunms * 23 / 100)

                                        Case "Data_Value"
                                            .Columns(s).Hidden = False
                                            .Columns(s).Width = (intTotalColunms * 7 / 100)

                                        Case "Data_Denominator"
                                            ' The denominator stays hidden unless its menu item is
                                            ' checked, which keeps the column and mnuDenominator
                                            ' in step for the toggle handler.
                                            .Columns(s).Hidden = Not mnuDenominator.Checked
                                            .Columns(s).Width = (intTotalColunms * 5 / 100)

                                        Case "FootNote"
                                            .Columns(s).Hidden = False
                                            ' FootNote has a fixed width of 16 pixels, whatever
                                            ' the screen size.
                                            .Columns(s).Width = 16

                                        Case "Unit_Name"
                                            .Columns(s).Hidden = False
                                            .Columns(s).Width = (intTotalColunms * 10 / 100)

                                        Case "Subgroup_Val"
                                            .Columns(s).Hidden = False
                                            .Columns(s).Width = (intTotalColunms * 10 / 100)

                                        Case "IC_Name"
                                            .Columns(s).Hidden = False
                                            .Columns(s).Width = (intTotalColunms * 10 / 100)
                                        Case Else
                                            ' A name with no width rule is compared, ignoring
                                            ' case, with the subgroup dimension names. A match is
                                            ' shown only when the subgroup expansion menu is
                                            ' checked.
                                            For Each dr In goDIDataView.SubgroupInfo.Rows
                                                If String.Compare(s, dr.Item("Name"), True) = 0 Then
                                                    .Columns.Item(dr.Item("Name")).Hidden = Not mnuExpandSubgroup.Checked
                                                    Exit For
                                                End If
                                            Next

                                    End Select

                                    Exit For
                                End If
                            Next
                        End If
                    Next

                    'Set ultragrid Appearance
                    dgdata.Cursor = Cursors.Hand
                    .Override.CellClickAction = CellClickAction.RowSelect

                    SetAutoFilterMenu()
                End With
            End With
        Catch ex As Exception
            ' Only the exception message is shown, and the styling already applied stays on the
            ' grid.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#Region " Private Methods "

    ''' <summary>
    ''' The current mbProcessing value is saved and restored rather than cleared, so a caller that
    ''' already set the flag still has it set afterwards.
    ''' </summary>
    Private Sub ApplyGridSelections()
        Dim lOldProcessing As Boolean
        lOldProcessing = mbProcessing
        mbProcessing = True

        ' The layout is loaded only if the selections file exists. Load uses "/" and Save uses
        ' "\", and on Windows both name the same file.
        If File.Exists(gsFldrSystem & "/UltraGridSelections.xml") Then
            dgdata.DisplayLayout.Load(gsFldrSystem & "/UltraGridSelections.xml")
        End If

        ' Row filtering and row summaries are allowed only when the data view has exactly one
        ' page. Otherwise both are turned off.
        If goDIDataView.PageCount = 1 Then
            dgdata.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True
            dgdata.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.True
        Else
            dgdata.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False
            dgdata.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.False
        End If

        ' The changed overrides are written back only to a file that already exists, so this
        ' method never creates the file.
        If File.Exists(gsFldrSystem & "\UltraGridSelections.xml") Then
            dgdata.DisplayLayout.Save(gsFldrSystem & "\UltraGridSelections.xml")
        End If

        mbProcessing = lOldProcessing

    End Sub

    Private Sub Panel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlAvlPagingSeperator.Paint
        ' The gradient is applied again on each paint of the separator panel.
        [Global].SetControlGradientEffect(pnlAvlPagingSeperator, [Global].GRAD_EffectFor.BARS, Nothing)
    End Sub

    ''' <summary>
    ''' blnChecked is the state before the toggle, and it becomes the new Hidden value. So checking
    ''' the item shows the subgroup detail columns and unchecking hides them. Nothing changes when
    ''' the grid has no rows, and names with no matching column are skipped.
    ''' </summary>
    Private Sub mnuExpandSubgroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExpandSubgroup.Click
        Dim blnChecked As Boolean = CType(sender, MenuItem).Checked

        CType(sender, MenuItem).Checked = Not blnChecked

        If dgdata.Rows.Count > 0 Then
            Dim dr As DataRow
            With dgdata.DisplayLayout.Bands(0)
                For Each dr In goDIDataView.SubgroupInfo.Rows
                    If .Columns.Exists(dr.Item("Name")) Then
                        .Columns.Item(dr.Item("Name")).Hidden = blnChecked
                    End If
                Next
            End With
        End If

    End Sub

    ''' <summary>
    ''' The new check state is also stored in the preferences. When filtering is turned off and
    ''' saved auto filters exist, they are cleared and the view is rebuilt through ChangeView. With
    ''' no saved filters, nothing is reloaded.
    ''' </summary>
    Private Sub mnuAutoFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAutoFilter.Click
        CType(sender, MenuItem).Checked = Not CType(sender, MenuItem).Checked
        goUserPreference.DataView.AllowRowFiltering = CType(sender, MenuItem).Checked

        If CType(sender, MenuItem).Checked Then
            dgdata.DisplayLayout.Bands(0).Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True
        Else
            dgdata.DisplayLayout.Bands(0).Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False
            If goUserPreference.UserSelection.DataViewFilters.UltraWinGridAutoFilters.Count > 0 Then
                goUserPreference.UserSelection.DataViewFilters.UltraWinGridAutoFilters.Clear()

                goUserPreference.UserSelection.UserSelectionChanged = True
                ChangeView(GetDataAction.Filter)
            End If
        End If


    End Sub

    ''' <summary>
    ''' The column's current visibility is read before anything changes and then inverted, while the
    ''' menu check is flipped on its own. The two stay matched because ApplyGridStyle sets Hidden to
    ''' the opposite of Checked. The handler throws if band 0 has no Data_Denominator column.
    ''' </summary>
    Private Sub mnuDenominator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDenominator.Click
        Dim blnHidden As Boolean = Not dgdata.DisplayLayout.Bands(0).Columns("Data_Denominator").Hidden
        CType(sender, MenuItem).Checked = Not CType(sender, MenuItem).Checked
        With dgdata.DisplayLayout.Bands(0)
            .Columns("Data_Denominator").Hidden = blnHidden
        End With
    End Sub


    ''' <summary>
    ''' Icons are looked up only for JET connections, and other server types return Nothing. The
    ''' cache key joins the id and the enum name, for example 12 and Indicator give "12,Indicator".
    ''' Whatever LoadImage returns is stored, so a repeat request with the same key is answered from
    ''' the cache.
    ''' </summary>
    Private Function GetIcon(ByVal elementNId As Integer, ByVal elementType As IconElementType) As Image
        Dim img As Image = Nothing
        If goDIConnection.ConnectionStringParameters.ServerType = DIServerType.JET Then
            If moImageDic.ContainsKey(elementNId.ToString & "," & elementType.ToString()) Then
                img = moImageDic(elementNId.ToString & "," & elementType.ToString)
            Else
                img = LoadImage(elementNId, elementType)
                moImageDic.Add(elementNId.ToString & "," & elementType.ToString(), img)
            End If
        End If
        Return img
    End Function


    Private Sub dgdata_InitializeLayout(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles dgdata.InitializeLayout
    End Sub


#End Region

End Class
