Imports System.IO
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.UC.DI_UCToolbarControl
Imports Xunit

Namespace Table

    ''' <summary>
    ''' The table window's jobs that change its layout or write its files: the Rows and columns
    ''' popup's Remove all, a picture saved from Save as, and the gallery's Edit saved again.
    ''' </summary>
    Partial Public Class TableWindowTests

        <Fact>
        Public Sub RowsRemoveAllSendsEveryRowFieldBackAndOutOfTheSort()
            ' The handler skips the table window itself (p Is f) and any form after the first, so
            ' only the Rows and columns popup opened by xptbsRowsColumns_Click is checked.
            OpenTable(Sub(f)
                          Dim bDone As Boolean = False
                          Gallery.GalleryFormTests.Answer(Of frmTable1)(Sub(p)
                                                                             If p Is f OrElse bDone Then Return
                                                                             bDone = True
                                                                             Run(p, "btnRowRemoveAll_Click", p, EventArgs.Empty)
                                                                             Assert.Empty(p.lstRows.Items)
                                                                             ' Superset requires that each of the four row fields
                                                                             ' is among the available list's tags. Other
                                                                             ' available fields may be present as well.
                                                                             Assert.Superset(New HashSet(Of String)({"Indicator_Name", "Unit_Name", "Subgroup_Val", "Area_Name"}), New HashSet(Of String)(p.lstAvl.Items.Cast(Of ListViewItem)().Select(Function(i) i.Tag.ToString())))
                                                                             Assert.Equal(0, p.TablePresentation.Fields.Rows.Count)
                                                                             ' Remove all must empty both the rows and the sort
                                                                             ' list of the presentation, not only the popup's
                                                                             ' list view.
                                                                             Assert.Equal(0, p.TablePresentation.Fields.Sort.Count)
                                                                             ' Cancelling closes the popup so the click that
                                                                             ' opened it can return.
                                                                             Run(p, "btnCancel_Click", p, EventArgs.Empty)
                                                                         End Sub, Sub() Run(f, "xptbsRowsColumns_Click", f, EventArgs.Empty))
                          ' bDone is set only inside the handler, so this fails if the popup never
                          ' appeared.
                          Assert.True(bDone)
                      End Sub)
        End Sub

        <Fact>
        Public Sub RowsMoveDownTakesTwoNeighbouringRowsDownTogether()
            OpenRowsPopup(Sub(p)
                              Dim asTags As String() = RowTags(p)
                              p.lstRows.Items(0).Selected = True
                              p.lstRows.Items(1).Selected = True
                              Run(p, "btnRowSortDown_Click", p, EventArgs.Empty)
                              ' Selecting the first two rows and moving down swaps the pair with
                              ' the row below. For tags a,b,c,d the result is c,a,b,d, and the
                              ' rest stays as it was.
                              Dim asMoved As String() = {asTags(2), asTags(0), asTags(1)}.Concat(asTags.Skip(3)).ToArray()
                              Assert.Equal(asMoved, RowTags(p))
                              ' The presentation's Rows collection must follow the list view's new
                              ' order, not just the display.
                              Assert.Equal(asMoved, p.TablePresentation.Fields.Rows.Select(Function(r) r.FieldID).ToArray())
                          End Sub)
        End Sub

        <Fact>
        Public Sub SortOrderMoveDownTakesTwoNeighbouringFieldsDownTogether()
            OpenRowsPopup(Sub(p)
                              ' As the wizard's table options step shows the sort order.
                              Run(p, "InitiateStep4")
                              ' The tags are read after InitiateStep4 has filled lstRowsSortSel,
                              ' and before the move.
                              Dim asTags As String() = p.lstRowsSortSel.Items.Cast(Of ListViewItem)().Select(Function(i) i.Tag.ToString()).ToArray()
                              p.lstRowsSortSel.Items(0).Selected = True
                              p.lstRowsSortSel.Items(1).Selected = True
                              Run(p, "btnRowsSortSelMoveDown_Click", p, EventArgs.Empty)
                              Dim asMoved As String() = {asTags(2), asTags(0), asTags(1)}.Concat(asTags.Skip(3)).ToArray()
                              Assert.Equal(asMoved, p.lstRowsSortSel.Items.Cast(Of ListViewItem)().Select(Function(i) i.Tag.ToString()).ToArray())
                              ' The same c,a,b,d order must reach Fields.Sort, which holds the
                              ' sort order apart from the row order.
                              Assert.Equal(asMoved, p.TablePresentation.Fields.Sort.Select(Function(r) r.FieldID).ToArray())
                          End Sub)
        End Sub

        <Fact>
        Public Sub RowDoubleClickTakesTheFieldOutOfTheGroupByList()
            OpenRowsPopup(Sub(p)
                              Dim sTag As String = RowTags(p)(0)
                              p.lstRows.Items(0).Selected = True
                              ' A double-click on a selected row sends that field back to
                              ' Fields.Available.
                              Run(p, "lstRows_DoubleClick", p, EventArgs.Empty)
                              Assert.DoesNotContain(sTag, RowTags(p))
                              Assert.Contains(sTag, p.TablePresentation.Fields.Available.Select(Function(r) r.FieldID))
                              ' The field must also leave the group-by combo's data table, whose
                              ' FIELDID column lists the fields that can be grouped on.
                              Assert.DoesNotContain(sTag, CType(p.cmbRowsList.DataSource, DataTable).Rows.Cast(Of DataRow)().Select(Function(r) r("FIELDID").ToString()))
                          End Sub)
        End Sub

        ''' <summary>Opens the Rows and columns popup on the shown table, runs check on it, then cancels it.</summary>
        Private Shared Sub OpenRowsPopup(ByVal check As Action(Of frmTable1))
            ' Cancelling sits in a Finally so a failing check still closes the popup and lets
            ' OpenTable finish. Assert.True(bDone) then proves the check ran at all.
            OpenTable(Sub(f)
                          Dim bDone As Boolean = False
                          Gallery.GalleryFormTests.Answer(Of frmTable1)(Sub(p)
                                                                             If p Is f OrElse bDone Then Return
                                                                             bDone = True
                                                                             Try
                                                                                 check(p)
                                                                             Finally
                                                                                 Run(p, "btnCancel_Click", p, EventArgs.Empty)
                                                                             End Try
                                                                         End Sub, Sub() Run(f, "xptbsRowsColumns_Click", f, EventArgs.Empty))
                          Assert.True(bDone)
                      End Sub)
        End Sub

        ''' <summary>
        ''' Returns the popup's row tags in list order; the ToString call fails if an item has no
        ''' Tag.
        ''' </summary>
        Private Shared Function RowTags(ByVal popup As frmTable1) As String()
            Return popup.lstRows.Items.Cast(Of ListViewItem)().Select(Function(i) i.Tag.ToString()).ToArray()
        End Function

        <Fact>
        Public Sub SaveAsPngWritesAPictureOfTheTablesSize()
            Dim sImage As String = Path.Combine(msFolder, "Population.png")
            Dim oTable As Size
            OpenTable(Sub(f)
                          ' The expected size comes from rendering the sheet's used range to a
                          ' bitmap with SpreadsheetGear, the same range a saved picture should
                          ' cover.
                          Using oBitmap As Bitmap = New SpreadsheetGear.Drawing.Image(f.moSpreadsheet.ActiveWorksheet.UsedRange).GetBitmap()
                              oTable = oBitmap.Size
                          End Using
                          ' The save dialog given the name and the PNG type, as the user would.
                          Dim oIdle As EventHandler = Sub(s, e)
                                                          ' A visible form with exactly two plain combo boxes
                                                          ' is taken to be the save dialog. ToArray copies the
                                                          ' list first because accepting the dialog closes a
                                                          ' form while the loop runs.
                                                          For Each oDialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(d) d.Visible AndAlso Boxes(d).Length = 2).ToArray()
                                                              Dim oBoxes As ComboBox() = Boxes(oDialog)
                                                              ' Index 1 of the file-type drop-down list is the
                                                              ' entry this test relies on to save as PNG.
                                                              oBoxes.Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDownList).SelectedIndex = 1
                                                              oBoxes.Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = sImage
                                                              CType(oDialog.AcceptButton, Button).PerformClick()
                                                          Next
                                                      End Sub
                          ' The save dialog is modal, so the Idle handler is what fills it and
                          ' accepts it from inside the dialog's message loop.
                          AddHandler Application.Idle, oIdle
                          Try
                              Run(f, "lnlSaveAs_LinkClicked", f, New LinkLabelLinkClickedEventArgs(Nothing))
                          Finally
                              ' The handler is removed so it cannot answer dialogs in later tests.
                              RemoveHandler Application.Idle, oIdle
                          End Try
                      End Sub)
            Using oImage As Image = Image.FromFile(sImage)
                Assert.True(oImage.RawFormat.Equals(Imaging.ImageFormat.Png))
                ' One pixel of difference is allowed in each dimension, since the saved picture
                ' may round its size differently from the rendered range.
                Assert.True(Math.Abs(oImage.Width - oTable.Width) <= 1 AndAlso Math.Abs(oImage.Height - oTable.Height) <= 1, oImage.Size.ToString() & " for a table of " & oTable.ToString())
            End Using
        End Sub

        <Fact>
        Public Sub SaveIntoAFileHeldOpenElsewhereIsShownAndNotTakenAsSaved()
            Dim sFile As String = Path.Combine(msFolder, "Held - Table.xls")
            File.WriteAllText(sFile, "")
            ' FileShare.None keeps the file locked for the whole save attempt.
            Using oHeld As New FileStream(sFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                OpenTable(Sub(f)
                              ' bSaved starts True, so the assertion below fails if
                              ' SavePresentation never ran or reported success.
                              Dim bSaved As Boolean = True
                              ' Exactly one message must be shown for the failed save.
                              Assert.Equal(1, Gallery.GalleryFormTests.AnswerMessages(Sub() bSaved = CBool(Run(f, "SavePresentation", sFile, False))))
                              Assert.False(bSaved)
                          End Sub)
            End Using
        End Sub

        ''' <summary>The plain combo boxes of a file dialog: the file name and the file type.</summary>
        Private Shared Function Boxes(ByVal dialog As Form) As ComboBox()
            ' Only controls whose exact type is ComboBox count, so subclasses found on the dialog
            ' are left out.
            Return dialog.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).ToArray()
        End Function

        <Fact>
        Public Sub GalleryEditSavesBackIntoTheGalleryFile()
            Dim sFile As String = Path.Combine(msFolder, "Edited - Table.xls")
            ' The table is saved first with the True flag, giving the gallery file that the editor
            ' later saves over.
            OpenTable(Sub(f) Assert.True(CBool(Run(f, "SavePresentation", sFile, True))))
            ' As the gallery's Edit opens it (frmGallery.Explorer.vb OpenPresentaionForEdit).
            Dim sText As String = Path.Combine([Global].gsFldrStock, "Temp", "Edited - Table.xml")
            ' The serialized presentation text from the saved workbook is written to Stock\Temp as
            ' an XML file. ReportName then points at that file, as the gallery's Edit does.
            File.WriteAllText(sText, Presentation.GetSerializedPresentationText(sFile, Presentation.PresentationType.Table))
            Dim oError As Exception = Nothing
            Using oEditor As New frmTable1()
                oEditor.DbConnection = [Global].goDIConnection
                oEditor.DbQuery = [Global].goDIQueries
                oEditor.DbUserPreference = [Global].goUserPreference
                oEditor.WizardMode = Presentation.WizardMode.Edit
                oEditor.ReportName = sText
                oEditor.PresentationPath = msFolder
                oEditor.ReportSelectionType = frmTable1.SelectionReportType.ReportSelection
                Gallery.GalleryFormTests.Answer(Of frmTable1)(Sub(f)
                                                                   Try
                                                                       ' Turning on the toolbar's suppress-duplicate-rows
                                                                       ' option gives the save a change that can be checked
                                                                       ' in the gallery file.
                                                                       Run(f, "DI5_ToolBar1_ButtonClicked", ButtonTypes.SuppresDuplicateRows)
                                                                       Run(f, "lnlSave_LinkClicked", f, New LinkLabelLinkClickedEventArgs(Nothing))
                                                                   Catch ex As Exception
                                                                       ' An exception inside the dialog's handler would not
                                                                       ' reach the test directly, so it is kept and
                                                                       ' rethrown after the dialog closes.
                                                                       oError = ex
                                                                   End Try
                                                                   ' Closing the editor lets ShowDialog return whether
                                                                   ' or not the steps threw.
                                                                   f.Close()
                                                               End Sub, Sub() oEditor.ShowDialog())
            End Using
            ' Rethrowing through ExceptionDispatchInfo keeps the original stack trace of the
            ' failure inside the dialog.
            If oError IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(oError).Throw()
            ' No workbook named after the edited presentation may be left in Stock\Temp; the save
            ' must go back into the gallery file.
            Assert.False(File.Exists(Path.Combine([Global].gsFldrStock, "Temp", "Edited - Table.xls")))
            ' The gallery file, read back through its serialized text, must carry the
            ' suppress-duplicate-rows setting.
            Assert.True(TablePresentation.LoadFromSerializeText(Presentation.GetSerializedPresentationText(sFile, Presentation.PresentationType.Table)).IsSuppressDuplicateRows)
        End Sub

    End Class

End Namespace
