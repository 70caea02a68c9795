' Lists the area levels above the deepest one in the user's selection and runs the subtotal
' summary log through the shared Calculate object. SetLevels must run first, since it sets
' miLastAreaLevel, which FillSubtotalSummaryLog passes on with the chosen levels before copying
' the subgroup details into moDESheetInfo.
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports Microsoft.Office.Interop
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Calculates

Partial Public Class frmCalculates
    Inherits UC.DI_UCRTLControl.RTLForm

    ' Object to hold the Data Export selections

    Private Sub SetLevels()
        Dim drv As DataRowView
        Dim dw As DataView
        Dim sSQL As String
        Dim objLVI As ListViewItem

        sSQL = String.Empty

        sSQL = goDIQueries.Calculates.GetAreaLevelByUserselection(goUserPreference.UserSelection, False)

        dw = goDIConnection.ExecuteDataTable(sSQL).DefaultView
        ' Descending order puts the highest level number in row 0; an empty result makes Item(0)
        ' fail.
        dw.Sort = "Area_Level DESC"
        miLastAreaLevel = CInt(dw.Item(0)("Area_Level"))

        sSQL = goDIQueries.Calculates.GetAreaLevelByUserselection(goUserPreference.UserSelection, True)

        dw = goDIConnection.ExecuteDataTable(sSQL).DefaultView
        ' Drops the deepest level, so if levels 1 to 4 exist, only 1 to 3 are listed.
        dw.RowFilter = "Area_Level < " & miLastAreaLevel
        dw.Sort = "Area_Level ASC"

        lv4_2_Level.Items.Clear()
        For Each drv In dw
            objLVI = New ListViewItem(drv("Area_Level").ToString())
            objLVI.SubItems.Add(drv("Area_Level_Name").ToString())
            lv4_2_Level.Items.Add(objLVI)
            objLVI = Nothing
        Next

        If lv4_2_Level.Items.Count > 0 Then
            ' Checks the last item, which after the ascending sort is the highest listed level,
            ' e.g. 3.
            lv4_2_Level.Items.Item(lv4_2_Level.Items.Count - 1).Checked = True
        End If
    End Sub

    Private Sub FillSubtotalSummaryLog()
        Dim dtAreaLevel As DataTable

        Try
            SetBALCalculateCommonProperties()

            Calculate.ApplicationWizardType = GaltaRio.Lib.DI_LibBAL.UI.Calculates.Calculates.WizardType.PopulationSummary

            Calculate.Step1SelectionDataTable = GetDataTableFromSelection(lv4_1_Selected)

            dtAreaLevel = GetDataTableFromAreaLevelSelection(lv4_2_Level)

            Calculate.FillSubtotalSummaryLog(goUserPreference, miLastAreaLevel, dtAreaLevel)

            moDESheetInfo.SubgroupGUID = Calculate.DESheetInformation.SubgroupGUID
            moDESheetInfo.Subgroup = Calculate.DESheetInformation.Subgroup

        Catch Ex As Exception
            ' Errors are shown as a message and not rethrown.
            MessageBox.Show(Ex.Message)

        Finally
            ' Runs even when the fill fails.
            Me.Cursor = Cursors.Default
        End Try
    End Sub
End Class
