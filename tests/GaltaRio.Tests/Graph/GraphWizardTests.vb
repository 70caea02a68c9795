Imports System.Drawing.Imaging
Imports System.IO
Imports System.Reflection
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.UC.DI_UCToolbarControl
Imports SpreadsheetGear
Imports SpreadsheetGear.Charts
Imports Xunit

Namespace Graph

    ''' <summary>
    ''' The graph wizard (frmGraphWizard) after the program's start, opened on a data view of total
    ''' and female population (IUS 1 and 2) of the three regions, 2000 and 2010, as the data view
    ''' opens it. Its private handlers run as its event wiring runs them; the message boxes it
    ''' shows are answered No (or OK), as the user would.
    ''' </summary>
    Public Class GraphWizardTests
        Implements IDisposable

        ''' <summary>
        ''' A clone of the global preference. The selection, chart type and limits the tests set
        ''' here stay off the shared global one; the wizard writes its own changes into this object
        ''' too.
        ''' </summary>
        Private ReadOnly moPreference As UserPreference
        Private ReadOnly moView As DIDataView
        Private ReadOnly msFolder As String = Path.Combine(Path.GetTempPath(), "GraphWizardTests" & Guid.NewGuid().ToString("N"))
        ''' <summary>
        ''' The last wizard opened by Open or OpenSaved; Dispose closes it.
        ''' </summary>
        Private moWizard As frmGraphWizard

        Public Sub New()
            ' Must run first: the constructor reads the [Global] connection, queries, preference
            ' and stock folder right after.
            Program.Start()
            ' A workbook cached by an earlier wizard would be shown instead of a new one.
            Dim sCache As String = Path.Combine([Global].gsFldrStock, "Temp", "Cache")
            If Directory.Exists(sCache) Then Array.ForEach(Directory.GetFiles(sCache, "Graph.*"), AddressOf File.Delete)
            Directory.CreateDirectory(msFolder)
            moPreference = CType([Global].goUserPreference.Clone(), UserPreference)
            moPreference.UserSelection.ShowIUS = True
            moPreference.UserSelection.IndicatorNIds = "1,2"
            moPreference.UserSelection.AreaNIds = "2,3,4"
            moPreference.UserSelection.TimePeriodNIds = "1,2,3"
            moPreference.Chart.ChartType = 51
            moView = New DIDataView(moPreference, [Global].goDIConnection, [Global].goDIQueries, "", "")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Closing goes through Answer because the wizard may ask to save on close. Without an
            ' answer, that modal box would block the test run.
            If moWizard IsNot Nothing AndAlso Not moWizard.IsDisposed Then Answer(AddressOf moWizard.Close)
        End Sub

        ''' <summary>The wizard as the data view opens it, shown without waiting.</summary>
        Private Function Open() As frmGraphWizard
            moWizard = New frmGraphWizard()
            moWizard.DbConnection = [Global].goDIConnection
            moWizard.DbQuery = [Global].goDIQueries
            moWizard.DbUserPreference = moPreference
            moWizard.DbDataview = moView
            ' Show is modeless. DoEvents lets the wizard's Load and first drawing finish before
            ' the test reads its controls or workbook.
            moWizard.Show()
            Application.DoEvents()
            Return moWizard
        End Function

        ''' <summary>
        ''' Runs the action; meanwhile the message boxes it shows are answered No (or OK), a file
        ''' dialog is given the file, and each other wizard window it shows is handed once to look.
        ''' </summary>
        Private Function Answer(ByVal action As Action, Optional ByVal look As Action(Of frmGraphWizard) = Nothing, Optional ByVal file As String = Nothing) As Integer
            ' Counted so tests can assert how many message boxes an action showed, usually exactly
            ' one.
            Dim iMessages As Integer = 0
            ' An exception thrown by look inside the Idle handler would be raised in the modal
            ' window's message loop. Keeping it here lets it be rethrown on the test's own path
            ' once action returns.
            Dim oError As Exception = Nothing
            ' Starts with the main wizard, so it is never treated as a dialog or handed to look.
            ' HashSet.Add returns False for forms already handled, so each window is answered once
            ' although Idle fires many times.
            Dim oSeen As New HashSet(Of Form)({moWizard})
            ' Application.Idle also fires while a modal window's message loop waits, so this
            ' handler runs while action is still blocked in ShowDialog or a message box.
            Dim oIdle As EventHandler = Sub(s, e)
                                            ' ToArray takes a snapshot, because clicking a button
                                            ' closes the form and changes OpenForms during the
                                            ' loop.
                                            For Each oBox As Form In Application.OpenForms.OfType(Of MessageBoxForm)().Where(Function(f) f.Visible AndAlso oSeen.Add(f)).ToArray()
                                                iMessages += 1
                                                ' Buttons searches nested containers, since a box's
                                                ' buttons may sit inside panels.
                                                Dim oButtons As List(Of Button) = Buttons(oBox)
                                                ' Presses the button tagged No. A box with only an
                                                ' OK button has no such button, so its last, and
                                                ' only, button is pressed.
                                                oButtons.Find(Function(b) CType(b.Tag, Msg_Buttons) = Msg_Buttons.NO OrElse b Is oButtons.Last()).PerformClick()
                                            Next
                                            ' A window counts as a file dialog only when the
                                            ' caller gave a file and the window has a ComboBox
                                            ' directly on it.
                                            For Each oDialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso file IsNot Nothing AndAlso f.Controls.OfType(Of ComboBox)().Any() AndAlso oSeen.Add(f)).ToArray()
                                                ' Takes the first combo box of exactly type ComboBox
                                                ' with the editable DropDown style, writes the path
                                                ' into it, and confirms with the form's
                                                ' AcceptButton.
                                                oDialog.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                                                CType(oDialog.AcceptButton, Button).PerformClick()
                                            Next
                                            ' The axis and format dialogs are themselves
                                            ' frmGraphWizard windows. Each one not yet seen is
                                            ' handed to look.
                                            For Each oChild As frmGraphWizard In Application.OpenForms.OfType(Of frmGraphWizard)().Where(Function(f) f.Visible AndAlso oSeen.Add(f)).ToArray()
                                                Try
                                                    look(oChild)
                                                Catch ex As Exception
                                                    oError = ex
                                                    ' BeginInvoke closes the failed window after this
                                                    ' handler returns. Its modal loop then ends and
                                                    ' action returns instead of hanging.
                                                    oChild.BeginInvoke(New MethodInvoker(AddressOf oChild.Close))
                                                End Try
                                            Next
                                        End Sub
            AddHandler Application.Idle, oIdle
            Try
                action()
            Finally
                RemoveHandler Application.Idle, oIdle
            End Try
            ' The original failure is kept as the inner exception.
            If oError IsNot Nothing Then Throw New Exception("In a window of the wizard", oError)
            Return iMessages
        End Function

        ''' <summary>
        ''' Collects depth-first: a control's own buttons come before those of its children. That
        ''' order decides which button counts as the last one in Answer.
        ''' </summary>
        Private Shared Function Buttons(ByVal parent As Control) As List(Of Button)
            Dim oButtons As New List(Of Button)(parent.Controls.OfType(Of Button)())
            For Each oChild As Control In parent.Controls
                oButtons.AddRange(Buttons(oChild))
            Next
            Return oButtons
        End Function

        Private Shared Function Run(ByVal form As frmGraphWizard, ByVal name As String, ParamArray args() As Object) As Object
            ' The handlers are private, so they are found by reflection. Matching on argument
            ' count as well as name picks the right method if a name is declared more than once.
            ' First throws when nothing matches, which fails the test at once.
            Return GetType(frmGraphWizard).GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length).Invoke(form, args)
        End Function

        ''' <summary>The workbook the wizard shows.</summary>
        Private Shared Function Book(ByVal form As frmGraphWizard) As IWorkbook
            ' moSpreadsheet is a non-public WorkbookView. Its ActiveWorkbook is the workbook the
            ' wizard shows in memory, not a file read back from disk.
            Dim oView As Object = GetType(frmGraphWizard).GetProperty("moSpreadsheet", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form)
            Return CType(oView, SpreadsheetGear.Windows.Forms.WorkbookView).ActiveWorkbook
        End Function

        Private Shared Function ChartOf(ByVal book As IWorkbook) As IChart
            Return book.Worksheets("Graph").Shapes(0).Chart
        End Function

        ''' <summary>The text of a cell of the Table sheet (row and column counted from 0).</summary>
        Private Shared Function TableCell(ByVal book As IWorkbook, ByVal row As Integer, ByVal column As Integer) As String
            ' SpreadsheetGear counts cells from 0. The invariant culture keeps numbers the same on
            ' any machine's locale.
            Return Convert.ToString(book.Worksheets("Table").Cells(row, column).Value, Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Shared Sub Choose(ByVal list As ListView, ByVal fieldId As String)
            list.SelectedItems.Clear()
            ' List items carry their field id in Tag. First throws when the field is missing from
            ' the list, failing the test at this point.
            list.Items.Cast(Of ListViewItem)().First(Function(i) CStr(i.Tag) = fieldId).Selected = True
        End Sub

        <Fact>
        Public Sub DataViewGraphOpensOnAColumnChartOfItsDataAndFeedsThePreview()
            Dim oPreview As New GaltaRio.UC.DI_UCGraphPreviewControl.GraphPreviewControl()
            Dim oShown As IWorkbook = Nothing
            ' LaunchGraphWizard shows the wizard modally. Look therefore keeps the shown workbook,
            ' and BeginInvoke closes the wizard only after the Idle handler has returned.
            Answer(Sub() [Global].LaunchGraphWizard([Global].goDIConnection, [Global].goDIQueries, moView, moPreference, oPreview, False),
                   Sub(f)
                       oShown = Book(f)
                       f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                   End Sub)
            Assert.Equal(ChartType.ColumnClustered, ChartOf(oShown).ChartType)
            ' Row 0 holds the column headers; columns 4 and 5 are the two periods.
            Assert.Equal({"2000", "2010"}, {TableCell(oShown, 0, 4), TableCell(oShown, 0, 5)})
            Assert.Equal("Population" & vbLf & "Number", oPreview.Graph.TablePresentation.Title & vbLf & oPreview.Graph.TablePresentation.Subtitle)
            ' The preview keeps its file name relative to Temp\Graph in the stock folder.
            Assert.True(File.Exists(Path.Combine([Global].gsFldrStock, "Temp", "Graph", oPreview.ExcelFilePath)))
        End Sub

        <Fact>
        Public Sub DataViewGraphThatTheWizardRefusesLeavesThePreviewItsGraph()
            ' The data view counts the rows left in it, the wizard all of them: a data view brought
            ' to the limit by deleting a row opens a wizard that ends in its Load.
            Dim oPreview As New GaltaRio.UC.DI_UCGraphPreviewControl.GraphPreviewControl()
            Dim oGraph As New GraphPresentation()
            ' The preview gets its own graph first, so the test can check it is not replaced.
            oPreview.Graph = oGraph
            moPreference.UserSelection.DataViewFilters.DeletedDataNIds = moView.GetPageData(1)(0)("Data_NId").ToString()
            moPreference.DataView.GraphPresentationLimit = moView.PresentationRecordCount
            Dim iLimit As Integer = [Global].goUserPreference.DataView.GraphPresentationLimit
            ' The limit is set on the global preference as well as the local clone. The Finally
            ' restores the global one, which other tests share.
            [Global].goUserPreference.DataView.GraphPresentationLimit = moView.PresentationRecordCount
            Try
                ' Exactly one message, the refusal, is expected. The wizard handed to look has no
                ' GraphPresentation.
                Assert.Equal(1, Answer(Sub() [Global].LaunchGraphWizard([Global].goDIConnection, [Global].goDIQueries, moView, moPreference, oPreview, False), Sub(f) Assert.Null(f.GraphPresentation)))
            Finally
                [Global].goUserPreference.DataView.GraphPresentationLimit = iLimit
            End Try
            ' Assert.Same checks it is the very same object, not an equal copy.
            Assert.Same(oGraph, oPreview.Graph)
        End Sub

        <Fact>
        Public Sub StepOneAxisFieldsRebuildTheChartAndTheXAxisCannotBeLeftEmpty()
            Dim oWizard As frmGraphWizard = Open()
            ' Setting the navigation bar's selected item switches the wizard's page; "1" is the
            ' axis step.
            oWizard.NvBar.diprop_SelectedItem = "1"
            Choose(oWizard.lstColumns, "TimePeriod")
            Run(oWizard, "lst_DoubleClick", oWizard.lstColumns, EventArgs.Empty)
            Choose(oWizard.lstAvl, "TimePeriod")
            Run(oWizard, "btnStep1MoveToRows_Click", oWizard.btnStep1MoveToRows, EventArgs.Empty)
            Choose(oWizard.lstRows, "Subgroup_Val")
            Run(oWizard, "lst_DoubleClick", oWizard.lstRows, EventArgs.Empty)
            Choose(oWizard.lstAvl, "Subgroup_Val")
            ' The same handler serves both move buttons; the sender passed decides the direction.
            ' With the column button, Subgroup_Val goes to the columns.
            Run(oWizard, "btnStep1MoveToRows_Click", oWizard.btnStep1MoveToColumn, EventArgs.Empty)
            ' Moving to page 2 rebuilds the table and chart from the new fields.
            oWizard.NvBar.diprop_SelectedItem = "2"
            Assert.Equal({"Female", "Total"}, {TableCell(Book(oWizard), 0, 4), TableCell(Book(oWizard), 0, 5)})
            ' Field objects are read late-bound through CallByName to get each FieldID.
            Assert.Equal({"Subgroup_Val"}, oWizard.GraphPresentation.TablePresentation.Fields.Columns.Cast(Of Object)().Select(Function(f) CStr(CallByName(f, "FieldID", CallType.Get))).ToArray())

            oWizard.NvBar.diprop_SelectedItem = "1"
            ' Removing every row field leaves the X axis empty. Leaving the step then shows one
            ' message, and the page number stays at 1.
            Run(oWizard, "btnRowRemoveAll_Click", Nothing, EventArgs.Empty)
            Assert.Equal(1, Answer(Sub() oWizard.NvBar.diprop_SelectedItem = "2"))
            Assert.Equal(1, oWizard.miPgNumber)
        End Sub

        <Fact>
        Public Sub StepOneMovesTwoAdjacentRowFieldsDownTogether()
            Dim oWizard As frmGraphWizard = Open()
            oWizard.NvBar.diprop_SelectedItem = "1"
            Dim sRows() As String = oWizard.lstRows.Items.Cast(Of ListViewItem)().Select(Function(i) CStr(i.Tag)).ToArray()
            oWizard.lstRows.SelectedItems.Clear()
            oWizard.lstRows.Items(0).Selected = True
            oWizard.lstRows.Items(1).Selected = True
            Run(oWizard, "btnRowSortDown_Click", Nothing, EventArgs.Empty)
            ' Example: rows [a, b, c, d] with a and b selected become [c, a, b, d]. The selected
            ' pair moves down one place together.
            Dim sMoved() As String = {sRows(2), sRows(0), sRows(1)}.Concat(sRows.Skip(3)).ToArray()
            Assert.Equal(sMoved, oWizard.lstRows.Items.Cast(Of ListViewItem)().Select(Function(i) CStr(i.Tag)).ToArray())
            ' The presentation's row fields must follow the list's new order.
            Assert.Equal(sMoved, oWizard.GraphPresentation.TablePresentation.Fields.Rows.Cast(Of Object)().Select(Function(f) CStr(CallByName(f, "FieldID", CallType.Get))).ToArray())
        End Sub

        <Fact>
        Public Sub ToolbarChangesTheChartTypeAndTheDataLabels()
            Dim oWizard As frmGraphWizard = Open()
            Run(oWizard, "DI5_ToolBar1_ButtonClicked", ButtonTypes.GraphLine)
            Assert.Equal(ChartType.BarClustered, ChartOf(Book(oWizard)).ChartType)
            ' The wizard writes the new chart type into the preference it was given, so the change
            ' shows on moPreference.
            Assert.Equal(57, moPreference.Chart.ChartType)
            Run(oWizard, "DI5_ToolBar1_ButtonClicked", ButtonTypes.GraphDataLabels)
            Assert.True(ChartOf(Book(oWizard)).HasDataLabels)
            ' A pie plots one series: the column fields go to the X axis.
            Run(oWizard, "DI5_ToolBar1_ButtonClicked", ButtonTypes.GraphPie)
            Assert.Equal(ChartType.Pie, ChartOf(Book(oWizard)).ChartType)
            ' After the pie button, the column field list is empty.
            Assert.Equal(0, oWizard.GraphPresentation.TablePresentation.Fields.Columns.Count)
        End Sub

        <Fact>
        Public Sub DataValueSortOrdersTheCategoriesDownThenUp()
            Dim oWizard As frmGraphWizard = Open()
            oWizard.chkDataValue.Checked = True
            ' Checking the box sorts descending: row 1 starts with Total and North. The order-type
            ' click then flips to ascending, giving Female and East.
            Assert.Equal({"Total", "North"}, {TableCell(Book(oWizard), 1, 2), TableCell(Book(oWizard), 1, 3)})
            Run(oWizard, "picOrderType_Click", Nothing, EventArgs.Empty)
            Assert.Equal({"Female", "East"}, {TableCell(Book(oWizard), 1, 2), TableCell(Book(oWizard), 1, 3)})
            ' The left panel is filled again after the X/Y-axis dialog; the sort stays as it is.
            oWizard.LoadLeftPanel()
            Assert.True(oWizard.chkDataValue.Checked)
            ' The sort entry kept for Data_Value is the ascending one set by the flip.
            Assert.Equal(Common.TableGraph.OrderType.Ascending, oWizard.GraphPresentation.TablePresentation.Fields.Sort("Data_Value").SortType)
        End Sub

        <Fact>
        Public Sub AxisDialogAppliesItsFieldsToTheWizardsChart()
            Dim oWizard As frmGraphWizard = Open()
            Answer(Sub() Run(oWizard, "xptbsXYAxis_Click", Nothing, EventArgs.Empty),
                   Sub(oDialog)
                       Choose(oDialog.lstRows, "Area_Name")
                       Run(oDialog, "lst_DoubleClick", oDialog.lstRows, EventArgs.Empty)
                       Choose(oDialog.lstAvl, "Area_Name")
                       Run(oDialog, "btnStep1MoveToRows_Click", oDialog.btnStep1MoveToColumn, EventArgs.Empty)
                       ' Apply writes the dialog's fields into the wizard's chart before OK closes
                       ' it.
                       oDialog.btnApply.PerformClick()
                       oDialog.btnOk.PerformClick()
                   End Sub)
            ' Series: each area in each period.
            Dim oBook As IWorkbook = Book(oWizard)
            ' Row 0 holds the period and row 1 the area. For example, column 3 reads "2000" over
            ' "East".
            Assert.Equal({"2000 East", "2000 North"}, {TableCell(oBook, 0, 3) & " " & TableCell(oBook, 1, 3), TableCell(oBook, 0, 4) & " " & TableCell(oBook, 1, 4)})
        End Sub

        <Fact>
        Public Sub FormatDialogStylesTheChartAndKeepsItsTemplate()
            Dim oWizard As frmGraphWizard = Open()
            Answer(Sub() Run(oWizard, "picFormatEdit_Click", Nothing, EventArgs.Empty),
                   Sub(oDialog)
                       oDialog.txtTitleCaption.Text = "Regions"
                       oDialog.cmbLegendLocation.SelectedValue = LegendPosition.Right.ToString()
                       oDialog.btnOk.PerformClick()
                   End Sub)
            Dim oChart As IChart = ChartOf(Book(oWizard))
            ' Only the title's first line changes; its second line stays the unit, "Number".
            Assert.Equal({"Regions" & vbLf & "Number", "Right"}, {oChart.ChartTitle.Text, oChart.Legend.Position.ToString()})
            ' The template saved for the graph shows the same choices when the dialog opens again.
            Dim sLegend As Object = Nothing
            Answer(Sub() Run(oWizard, "picFormatEdit_Click", Nothing, EventArgs.Empty),
                   Sub(oDialog)
                       sLegend = oDialog.cmbLegendLocation.SelectedValue
                       ' Cancel closes the dialog without changing anything; only the value read
                       ' before it matters.
                       oDialog.btnCancel.PerformClick()
                   End Sub)
            Assert.Equal("Right", sLegend)
        End Sub

        <Fact>
        Public Sub PageSetupGoesToTheSheetAndThePresentation()
            Dim oWizard As frmGraphWizard = Open()
            oWizard.DiPresentationPageSetupControl1.PageOrientation = GaltaRio.UC.DI_UCPresentationPageSetupControl.Orientation.Portrait
            oWizard.DiPresentationPageSetupControl1.FitToPage = True
            ' Copies the page setup control's choices to the active sheet and to the presentation.
            Run(oWizard, "ApplyPrintSettings", False)
            Assert.Equal({PageOrientation.Portrait.ToString(), "True"}, {Book(oWizard).ActiveWorksheet.PageSetup.Orientation.ToString(), Book(oWizard).ActiveWorksheet.PageSetup.FitToPages.ToString()})
            Assert.Equal(GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.Orientation.Portrait, oWizard.GraphPresentation.TablePresentation.Orientation)
        End Sub

        <Fact>
        Public Sub FinishSavesTheGraphWithItsThumbnailAndRefusesAnExistingName()
            Dim oWizard As frmGraphWizard = Open()
            ' Page 3 is the save step, where the folder and name are given.
            oWizard.NvBar.diprop_SelectedItem = "3"
            oWizard.txtGalleryLocation.Text = msFolder
            oWizard.txtFileName.Text = "Regions"
            Answer(Sub() Run(oWizard, "DI5_NavigationBar1_DINav_Finish_Clicked"))
            Dim sSaved As String = Path.Combine(msFolder, "Regions - Graph.xls")
            ' A JPEG thumbnail is written beside the saved workbook, with the same name.
            Assert.True(File.Exists(Path.ChangeExtension(sSaved, ".jpg")))
            ' The graph's settings are read back from the serialized text stored in the saved
            ' workbook.
            Dim oSaved As GraphPresentation = GraphPresentation.LoadFromSerializeText(Presentation.GetSerializedPresentationText(sSaved, Presentation.PresentationType.Graph))
            Assert.Equal("Population", oSaved.TablePresentation.Title)
            Assert.Equal(ChartType.ColumnClustered, ChartOf(Factory.GetWorkbook(sSaved)).ChartType)

            Dim oSecond As frmGraphWizard = Open()
            oSecond.NvBar.diprop_SelectedItem = "3"
            oSecond.txtGalleryLocation.Text = msFolder
            oSecond.txtFileName.Text = "Regions"
            ' The same folder and name are refused with one message, and the second wizard stays
            ' open.
            Assert.Equal(1, Answer(Sub() Run(oSecond, "DI5_NavigationBar1_DINav_Finish_Clicked")))
            Assert.True(oSecond.Visible)
        End Sub

        <Fact>
        Public Sub PicturesGoToAFileInTheChosenFormatAndToTheClipboard()
            Dim oWizard As frmGraphWizard = Open()
            Dim sPicture As String = Path.Combine(msFolder, "Graph.png")
            ' The picture goes to a PNG file at 400 by 300, drawn from the file behind the shown
            ' workbook.
            Run(oWizard, "CreateThumbnail", Book(oWizard).FullName, sPicture, ImageFormat.Png, 1.0F, New Size(400, 300))
            Using oPicture As Image = Image.FromFile(sPicture)
                Assert.Equal({ImageFormat.Png.Guid.ToString(), New Size(400, 300).ToString()}, {oPicture.RawFormat.Guid.ToString(), oPicture.Size.ToString()})
            End Using
            ' Clearing the clipboard first means ContainsImage shows that the handler put the
            ' picture there.
            Clipboard.Clear()
            Run(oWizard, "GetPresentaionImageToClipBoard")
            Assert.True(Clipboard.ContainsImage())
            ' The page setup control's custom size matches the presentation's Width and Height.
            Assert.Equal(oWizard.DiPresentationPageSetupControl1.CustomSize, New Size(oWizard.GraphPresentation.Width, oWizard.GraphPresentation.Height))
        End Sub

        <Fact>
        Public Sub SidebarGetsACopyThatKeepsTheGraph()
            Dim oWizard As frmGraphWizard = Open()
            ' One message box is shown and answered during the sidebar save.
            Assert.Equal(1, Answer(Sub() Run(oWizard, "lnlSlidebarSave_LinkClicked", Nothing, Nothing)))
            ' The sidebar copy's name joins the title and subtitle: "Population Number -
            ' Graph.xls".
            Dim sCopy As String = Path.Combine([Global].gsFldrSidebar, "Graph", "Population Number - Graph.xls")
            Assert.Equal("Population", GraphPresentation.LoadFromSerializeText(Presentation.GetSerializedPresentationText(sCopy, Presentation.PresentationType.Graph)).TablePresentation.Title)
        End Sub

        <Fact>
        Public Sub SidebarSaveThatFailsSaysSo()
            Dim oWizard As frmGraphWizard = Open()
            ' The sidebar copy is named after the title, here too long for a file name.
            oWizard.GraphPresentation.TablePresentation.Title = New String("P"c, 250)
            ' The failed save is reported with one message box.
            Assert.Equal(1, Answer(Sub() Run(oWizard, "lnlSlidebarSave_LinkClicked", Nothing, Nothing)))
        End Sub

        ''' <summary>
        ''' Finishes the wizard's graph as "Regions", then opens the saved graph in the mode given,
        ''' as the gallery (or the sidebar) hands it over; gives the saved file.
        ''' </summary>
        Private Function OpenSaved(ByVal mode As Presentation.WizardMode) As String
            Dim oWizard As frmGraphWizard = Open()
            oWizard.NvBar.diprop_SelectedItem = "3"
            oWizard.txtGalleryLocation.Text = msFolder
            oWizard.txtFileName.Text = "Regions"
            Answer(Sub() Run(oWizard, "DI5_NavigationBar1_DINav_Finish_Clicked"))
            Dim sSaved As String = Path.Combine(msFolder, "Regions - Graph.xls")
            ' The serialized graph is handed over as an XML file beside the stock.
            Dim sReport As String = Path.Combine([Global].gsFldrStock, "Temp", "Regions - Graph.xml")
            File.WriteAllText(sReport, Presentation.GetSerializedPresentationText(sSaved, Presentation.PresentationType.Graph))
            ' The reopened wizard gets no preference or data view. It builds its graph from the
            ' XML named in ReportName, and PresentationPath points to the folder of the saved
            ' graph.
            moWizard = New frmGraphWizard()
            moWizard.WizardMode = mode
            moWizard.ReportName = sReport
            moWizard.PresentationPath = msFolder
            moWizard.DbConnection = [Global].goDIConnection
            moWizard.DbQuery = [Global].goDIQueries
            moWizard.Show()
            Application.DoEvents()
            Return sSaved
        End Function

        <Fact>
        Public Sub StyleTemplateIsSavedToAFileAndImportedFromASavedGraph()
            Dim oWizard As frmGraphWizard = Open()
            Dim sTemplate As String = Path.Combine(msFolder, "Mine.xml")
            oWizard.GraphPresentation.GraphAppearence.Legends.ElementPosition = LegendPosition.Left
            ' The file argument lets Answer fill the save dialog with the template path.
            Answer(Sub() Run(oWizard, "picFormatSaveAs_Click", Nothing, EventArgs.Empty), file:=sTemplate)
            Assert.Equal(LegendPosition.Left, Common.StyleTemplate.LoadStyleTemplate(sTemplate).Legends.ElementPosition)
            ' A graph saved with that style lends it to another graph's chart.
            oWizard.GraphPresentation.TablePresentation.TemplateFileName = "GraphWizardTests"
            Run(oWizard, "DI5_ToolBar1_ButtonClicked", ButtonTypes.GraphDataLabels)
            Assert.Equal(LegendPosition.Left, ChartOf(Book(oWizard)).Legend.Position)
            oWizard.NvBar.diprop_SelectedItem = "3"
            oWizard.txtGalleryLocation.Text = msFolder
            oWizard.txtFileName.Text = "Styled"
            Answer(Sub() Run(oWizard, "DI5_NavigationBar1_DINav_Finish_Clicked"))
            Dim oSecond As frmGraphWizard = Open()
            Try
                ' Importing from the saved workbook gives the second wizard's chart the same left
                ' legend.
                Answer(Sub() Run(oSecond, "picFormatImport_Click", Nothing, EventArgs.Empty), file:=Path.Combine(msFolder, "Styled - Graph.xls"))
                Assert.Equal(LegendPosition.Left, ChartOf(Book(oSecond)).Legend.Position)
            Finally
                ' The template lives in the shared stock folder. Deleting it keeps later runs from
                ' finding it.
                File.Delete(Path.Combine([Global].gsFldrStock, "Format", "Graph", "GraphWizardTests.xml"))
            End Try
        End Sub

        <Fact>
        Public Sub SaveAsksForAFileOnceThenSavesTheChangesThere()
            Dim oWizard As frmGraphWizard = Open()
            Dim sSaved As String = Path.Combine(msFolder, "Mine - Graph.xls")
            ' The first save shows a file dialog, which gets sSaved. The window title then becomes
            ' the file's name without extension.
            Answer(Sub() Run(oWizard, "lnlSave_LinkClicked", Nothing, Nothing), file:=sSaved)
            Assert.Equal("Mine - Graph", oWizard.Text)
            Run(oWizard, "DI5_ToolBar1_ButtonClicked", ButtonTypes.GraphStrip)
            ' No file is passed this time: the second save writes to the same file without asking,
            ' so the line chart is found there.
            Answer(Sub() Run(oWizard, "lnlSave_LinkClicked", Nothing, Nothing))
            Assert.Equal(ChartType.Line, ChartOf(Factory.GetWorkbook(sSaved)).ChartType)
        End Sub

        <Fact>
        Public Sub SaveThatTheGalleryRefusesLeavesTheGraphUnsaved()
            Dim oWizard As frmGraphWizard = Open()
            Dim sTitle As String = oWizard.Text
            ' The folder and the name together may not be longer than 215 characters.
            Dim sSaved As String = Path.Combine(msFolder, New String("R"c, 216 - msFolder.Length) & ".xls")
            Assert.Equal(1, Answer(Sub() Run(oWizard, "lnlSave_LinkClicked", Nothing, Nothing), file:=sSaved))
            Assert.Equal(sTitle, oWizard.Text)
            ' After the refusal, no file is written and the window title is unchanged.
            Assert.False(File.Exists(sSaved))
        End Sub

        <Fact>
        Public Sub SavedGraphOpensForEditOnItsOwnWorkbook()
            Dim sSaved As String = OpenSaved(Presentation.WizardMode.Edit)
            ' GetFullPath normalises the path. In Edit mode the wizard works on the saved workbook
            ' itself.
            Assert.Equal(Path.GetFullPath(sSaved), Book(moWizard).FullName)
            Assert.EndsWith("Regions - Graph", moWizard.Text)
        End Sub

        <Fact>
        Public Sub SidebarModeKeepsTheChangesInTheSidebarFile()
            ' In sidebar mode the changes go back into the saved file only while the global
            ' special-mode flag is on. The Finally resets the flag for other tests.
            Dim sSaved As String = OpenSaved(Presentation.WizardMode.SidebarMode)
            Run(moWizard, "DI5_ToolBar1_ButtonClicked", ButtonTypes.GraphStrip)
            [Global].gbSidebarSpecialMode = True
            Try
                Answer(Sub() Run(moWizard, "lnlSlidebarSave_LinkClicked", Nothing, Nothing))
            Finally
                [Global].gbSidebarSpecialMode = False
            End Try
            Assert.Equal(ChartType.Line, ChartOf(Factory.GetWorkbook(sSaved)).ChartType)
            Assert.NotNull(GraphPresentation.LoadFromSerializeText(Presentation.GetSerializedPresentationText(sSaved, Presentation.PresentationType.Graph)))
        End Sub

        <Fact>
        Public Sub ClosingAsksToSaveAndCachesTheGraphForThePreview()
            Dim oWizard As frmGraphWizard = Open()
            ' The prompt is a preference (on by default) that other tests turn off for a while.
            Dim bAsk As Boolean = [Global].goUserPreference.General.ShowPresentationSaveDialog
            [Global].goUserPreference.General.ShowPresentationSaveDialog = True
            Try
                ' The single message is the save prompt; answering No lets the close go on.
                Assert.Equal(1, Answer(AddressOf oWizard.Close))
            Finally
                [Global].goUserPreference.General.ShowPresentationSaveDialog = bAsk
            End Try
            Dim sCache As String = Path.Combine([Global].gsFldrStock, "Temp", "Cache")
            Assert.Equal("Population", GraphPresentation.Load(Path.Combine(sCache, "Graph.xml")).TablePresentation.Title)
            ' The cached workbook is byte for byte the wizard's temporary workbook.
            Assert.Equal(File.ReadAllBytes(Path.Combine(sCache, "Graph.xls")), File.ReadAllBytes(Path.Combine([Global].gsFldrStock, "Temp", "Graph", oWizard.ExcelFileName)))
        End Sub

        <Fact>
        Public Sub WizardBoxAndLeftPanelArrowToggle()
            Dim oWizard As frmGraphWizard = Open()
            Run(oWizard, "xptbsWizard_Click", Nothing, EventArgs.Empty)
            ' The wizard button swaps the navigation panel and the bottom panel; a second click
            ' swaps them back.
            Assert.Equal({False, True}, {oWizard.pnlNavigation.Visible, oWizard.pnlBottom.Visible})
            Run(oWizard, "xptbsWizard_Click", Nothing, EventArgs.Empty)
            Assert.Equal({True, False}, {oWizard.pnlNavigation.Visible, oWizard.pnlBottom.Visible})
            Run(oWizard, "picShowLeftPanel_Click", Nothing, EventArgs.Empty)
            Assert.False(oWizard.pnlLeft.Visible)
        End Sub

    End Class

End Namespace
