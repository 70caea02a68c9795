Imports System.Reflection
Imports GaltaRio.DI_UserInterface
Imports Xunit

Namespace DataView

    ''' <summary>The data view's Statistics (D20): frmStatics opened from the data page's toolbar.</summary>
    Public Class StatisticsTests

        ''' <summary>
        ''' At the end of its horizontal scroll bar the dialog shows the Variance column whole, and
        ''' a row's +/- sign shows the IUS's data rows under it.
        ''' </summary>
        <Fact>
        Public Sub StatisticsReachTheVarianceColumnAndExpandEachIUSRows()
            ' Starts the application, then sets the global selection (IUS 4 to 6, areas 1 to 4,
            ' periods 3 and 4) and marks it changed so frmData loads it.
            Program.Start()
            With [Global].goUserPreference.UserSelection
                .ShowIUS = True
                .IndicatorNIds = "4,5,6"
                .AreaNIds = "1,2,3,4"
                .TimePeriodNIds = "3,4"
                .UserSelectionChanged = True
            End With
            ' The data page must be shown and fetched before its toolbar can open the dialog.
            [Global].goFrmMain.ShowRequiredPage("frmData")
            Dim oPage As frmData = [Global].GetfrmDataFromMdiChildForm()
            Dim iShownWidth, iWidth, iRowsBefore, iRowsAfter, iDetailHeight, iRowHeight, iChildRows As Integer
            Dim sVariance As String = Nothing
            Dim dVariance As Double
            ' Runs on the open dialog: it reads every value while the dialog is up, then closes it
            ' so the toolbar call can return.
            Dim oRead As Action(Of frmStatics) =
                Sub(f)
                    Dim oView As DataGridView = f.dgStats.Controls.OfType(Of DataGridView)().Single()
                    ' Painted once, as on screen, so the scroll bar has its range.
                    oView.Refresh()
                    Dim oBar As HScrollBar = oView.Controls.OfType(Of HScrollBar)().Single()
                    ' Maximum − LargeChange + 1 is the furthest value a user can scroll to;
                    ' OnScroll is protected, hence the reflection call.
                    Dim oLast As New ScrollEventArgs(ScrollEventType.Last, oBar.Maximum - oBar.LargeChange + 1)
                    GetType(ScrollBar).GetMethod("OnScroll", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oBar, {oLast})
                    Dim iVariance As Integer = oView.Columns("Variance").Index
                    iWidth = f.dgStats.DisplayLayout.Bands(0).Columns("Variance").Width
                    Dim oShown As Rectangle = oView.GetColumnDisplayRectangle(iVariance, True)
                    ' The visible width of the Variance column, clipped at the grid's client edge,
                    ' must equal its full layout width.
                    iShownWidth = Math.Min(oShown.Right, oView.ClientSize.Width) - oShown.Left
                    sVariance = CStr(oView.Rows(0).Cells(iVariance).Value)
                    Dim oStats As DataRow = CType(f.dgStats.DataSource, DataTable).Rows(0)
                    dVariance = CDbl(oStats("Variance"))
                    iChildRows = oStats.GetChildRows("Data").Length

                    iRowsBefore = oView.RowCount
                    ' A click near the left of row 0's Indicator_Name cell, where the +/- sign is
                    ' drawn.
                    Dim oSign As New DataGridViewCellMouseEventArgs(oView.Columns("Indicator_Name").Index, 0, 5, 10, New MouseEventArgs(MouseButtons.Left, 1, 5, 10, 0))
                    GetType(DataGridView).GetMethod("OnCellMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oView, {oSign})
                    ' Reading the active row brings the grid's rows up to date.
                    Dim oActive As Object = f.dgStats.ActiveRow
                    iRowsAfter = oView.RowCount
                    iDetailHeight = oView.Rows(1).Height
                    iRowHeight = oView.RowTemplate.Height
                    f.Close()
                End Sub
            ' The Statistics toolbar button opens the dialog; Answer is expected to report 1.
            Assert.Equal(1, Gallery.GalleryFormTests.Answer(oRead, Sub() oPage.DI5_ToolBar1_ButtonClicked(GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.Statistics)))
            Assert.Equal(iWidth, iShownWidth)
            ' The grid shows the variance rounded to two decimal places.
            Assert.Equal(Math.Round(dVariance, 2), CDbl(sVariance), 6)
            Assert.Equal(12, iChildRows)
            Assert.Equal(iRowsBefore + 1, iRowsAfter)
            ' Expanding adds one detail row as tall as the child rows plus one more row, 13 row
            ' heights for 12 children.
            Assert.Equal((iChildRows + 1) * iRowHeight, iDetailHeight)
        End Sub

    End Class

End Namespace
