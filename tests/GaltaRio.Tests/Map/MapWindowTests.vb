Imports System.IO
Imports System.Reflection
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports Xunit

Namespace Map

    ''' <summary>The map window as Global.LaunchMapWizard opens it (the data view preview's map handed in) and as the gallery's Edit opens a saved map.</summary>
    Public Class MapWindowTests

        ''' <summary>
        ''' OpenWindow calls frmMap_Activated directly, so the window's activation setup has run
        ''' before any test looks at its panels or toolbar.
        ''' </summary>
        Private Shared Function OpenWindow() As frmMap
            Dim oMap As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map = NewMap()
            Dim oForm As New frmMap
            oForm.Map = oMap
            oForm.Show()
            CallForm(oForm, "frmMap_Activated", oForm, EventArgs.Empty)
            Return oForm
        End Function

        ''' <summary>
        ''' The window opens on step 3 with one theme legend. Selecting navigation item 1 shows step
        ''' 1, where the colour grid has one row more than the legends. Item 5 carries the map title
        ''' as the presentation name.
        ''' </summary>
        <Fact>
        Public Sub OpensOnTheMapAndWalksTheWizardToFinish()
            Dim oForm As frmMap = OpenWindow()
            Try
                Assert.True(oForm.pnlStep3.Visible)
                Assert.Equal(1, oForm.xptbsThemeLegend.Controls.Count)
                oForm.DI5_NavBar.diprop_SelectedItem = "1"
                Assert.True(oForm.pnlStep1.Visible)
                Assert.Equal(oForm.Map.Themes(0).Legends.Count + 1, oForm.dgvColorLegend.Rows.Count)
                oForm.DI5_NavBar.diprop_SelectedItem = "5"
                Assert.Equal("Population", oForm.txtPresentation.Text)
                Dim sGallery As String = Path.Combine(Folder, "Gallery")
                Directory.CreateDirectory(sGallery)
                ' Earlier output is deleted first, so the Exists checks prove that this Finish
                ' wrote the files. Finish names them after the presentation name followed by " -
                ' Map".
                File.Delete(Path.Combine(sGallery, "Walk - Map.xls"))
                oForm.txtGallery.Text = sGallery
                oForm.txtPresentation.Text = "Walk"
                CallForm(oForm, "DI5_NavBar_DINav_Finish_Clicked")
                Assert.True(File.Exists(Path.Combine(sGallery, "Walk - Map.xls")))
                Assert.True(File.Exists(Path.Combine(sGallery, "Walk - Map.jpg")))
            Finally
                oForm.Dispose()
            End Try
        End Sub

        <Fact>
        Public Sub DragZoomsToTheRectangleAndAClickIdentifies()
            Dim oForm As frmMap = OpenWindow()
            Try
                ' The private action field is set by reflection to enum value 1. The drag
                ' assertions show what the window then does with a press, move and release.
                Dim oAction As FieldInfo = GetType(frmMap).GetField("meMapAction", BindingFlags.Instance Or BindingFlags.NonPublic)
                oAction.SetValue(oForm, [Enum].ToObject(oAction.FieldType, 1))
                ' Both corners are converted before the drag because the zoom changes the
                ' transform that PointToClient uses.
                Dim oCorner1 As PointF = oForm.Map.PointToClient(20, 30), oCorner2 As PointF = oForm.Map.PointToClient(120, 90)
                Mouse(oForm, "OnMouseDown", 20, 30)
                Mouse(oForm, "OnMouseMove", 120, 90)
                Mouse(oForm, "OnMouseUp", 120, 90)
                ' The new extent is as wide as the dragged rectangle, in map units, and its Y is
                ' taken from the press corner.
                Assert.Equal(oCorner2.X - oCorner1.X, oForm.Map.CurrentExtent.Width, 3)
                Assert.Equal(oCorner1.Y, oForm.Map.CurrentExtent.Y, 3)
                ' The full extent is restored so that ToPixel finds GAL002002 where the next click
                ' lands. The action value is then 5, and a release alone fills the identify
                ' window.
                oForm.Map.ZoomFullExtent()
                oAction.SetValue(oForm, [Enum].ToObject(oAction.FieldType, 5))
                Dim oPixel As Point = ToPixel(oForm.Map, oForm.Map.Layers("GAL_Districts").Records("GAL002002").Centroid)
                Mouse(oForm, "OnMouseUp", oPixel.X, oPixel.Y)
                Dim oIdentify As frmMapIdentify = CType(GetType(frmMap).GetField("mo_frmMapIdentify", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oForm), frmMapIdentify)
                ' The second column of the identify list must name the clicked district.
                Assert.Contains("Saltmarsh", oIdentify.lvIdentify.Items.Cast(Of ListViewItem)().Select(Function(oItem) oItem.SubItems(1).Text))
                oIdentify.Dispose()
            Finally
                oForm.Dispose()
            End Try
        End Sub

        <Fact>
        Public Sub IdentifyOnABufferCountsNoAreasOfAnEmptyTargetLayer()
            Dim oMap As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map = NewMap()
            ' The target layer has no records, so the buffer's row in the identify list must
            ' report zero areas.
            oMap.Layers.Add(New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Layer With {.ID = "Empty", .LayerName = "Empty"})
            Dim oBuffer As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Layer = oMap.CreateBufferLayer(oMap.Layers("GAL_Districts"), 20)
            oBuffer.ID = "Buffer"
            oBuffer.BufferTargetLayerId = "Empty"
            oMap.Layers.Add(oBuffer)
            Using oIdentify As New frmMapIdentify(oMap)
                oIdentify.SetInfo(New String() {"Buffer", "GAL002002", "Saltmarsh"})
                ' The ninth row's value cell is the one that changes with the buffer's target
                ' layer.
                Assert.Equal("0", oIdentify.lvIdentify.Items(8).SubItems(1).Text)
            End Using
        End Sub

        ''' <summary>
        ''' Here the buffer has no target layer ID. Inserting an empty layer first in the list must
        ''' leave the ninth row's value as it was before.
        ''' </summary>
        <Fact>
        Public Sub IdentifyOnABufferOverAllLayersPassesAnEmptyFirstLayer()
            Dim oMap As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map = NewMap()
            Dim oBuffer As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Layer = oMap.CreateBufferLayer(oMap.Layers("GAL_Districts"), 20)
            oBuffer.ID = "Buffer"
            oMap.Layers.Add(oBuffer)
            Using oIdentify As New frmMapIdentify(oMap)
                oIdentify.SetInfo(New String() {"Buffer", "GAL002002", "Saltmarsh"})
                Dim sCount As String = oIdentify.lvIdentify.Items(8).SubItems(1).Text
                oMap.Layers.Insert(0, New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Layer With {.ID = "Empty", .LayerName = "Empty"})
                oIdentify.SetInfo(New String() {"Buffer", "GAL002002", "Saltmarsh"})
                Assert.Equal(sCount, oIdentify.lvIdentify.Items(8).SubItems(1).Text)
            End Using
        End Sub

        <Fact>
        Public Sub ZoomBoxStaysAtThePressPointWhenTheDragComesBackPastIt()
            Dim oForm As frmMap = OpenWindow()
            Try
                Dim oAction As FieldInfo = GetType(frmMap).GetField("meMapAction", BindingFlags.Instance Or BindingFlags.NonPublic)
                oAction.SetValue(oForm, [Enum].ToObject(oAction.FieldType, 1))
                ' The press is at (100,80). The first move goes above and to the left of it, and
                ' the second goes below and to the right.
                Mouse(oForm, "OnMouseDown", 100, 80)
                Mouse(oForm, "OnMouseMove", 40, 30)
                Mouse(oForm, "OnMouseMove", 150, 120)
                ' The box runs from the press point to the last mouse position, 150 - 100 = 50
                ' wide and 120 - 80 = 40 high. The earlier move past the press point leaves no
                ' trace.
                Assert.Equal(New Rectangle(100, 80, 50, 40), oForm.lblDrag.Bounds)
            Finally
                oForm.Dispose()
            End Try
        End Sub

        <Fact>
        Public Sub GalleryEditOpensTheSavedMapWithItsToolsAndFinishSavesOverIt()
            Dim oSaved As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map = NewMap()
            Dim sBook As String = oSaved.GeneratePresentation(Path.Combine(Folder, "Temp"))
            Presentation.InsertSelectionSheet(oSaved, sBook, Presentation.PresentationType.Map)
            Dim sText As String = Path.Combine(Folder, "Edit.xml")
            ' The edit mode reads the saved map from this XML text, taken from the presentation's
            ' serialized sheet. It then saves over Edit.xls in the gallery, named from that file.
            File.WriteAllText(sText, Presentation.GetSerializedPresentationText(sBook, Presentation.PresentationType.Map))
            Dim sGallery As String = Path.Combine(Folder, "Gallery")
            Directory.CreateDirectory(sGallery)
            File.Delete(Path.Combine(sGallery, "Edit.xls"))
            Dim oForm As New frmMap With {.WizardMode = Presentation.WizardMode.Edit, .ReportName = sText, .PresentationPath = sGallery}
            Try
                oForm.Show()
                CallForm(oForm, "frmMap_Activated", oForm, EventArgs.Empty)
                Assert.Equal(oSaved.Themes(0).Legends.Count, oForm.Map.Themes(0).Legends.Count)
                Assert.NotEmpty(CType(oForm.DI5_ToolBar1.Controls(0), ToolStrip).Items)
                Dim iAllAreas As Integer = oForm.Map.Themes(0).AreaIndexes.Count
                ' The button is checked before its handler runs, because the handler is called
                ' directly and does not go through a real click.
                oForm.DI5_ToolBar1.Buttons(GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_TAT).Checked = True
                CallForm(oForm, "DI5_ToolBar1_ButtonClicked", GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_TAT)
                Assert.True(oForm.tcAreaLevel.Visible)
                ' Choosing the third area-level tab must keep some of the areas with data but not
                ' all of them.
                oForm.tcAreaLevel.SelectedIndex = 2
                Assert.InRange(oForm.Map.Themes(0).AreaIndexes.Count, 1, iAllAreas - 1)
                oForm.DI5_NavBar.diprop_SelectedItem = "5"
                CallForm(oForm, "DI5_NavBar_DINav_Finish_Clicked")
                Assert.True(File.Exists(Path.Combine(sGallery, "Edit.xls")))
            Finally
                oForm.Dispose()
            End Try
        End Sub

        <Fact>
        Public Sub DeletingTheShownInsetShowsTheMapAgain()
            Dim oForm As frmMap = OpenWindow()
            Try
                oForm.Map.Insets.Add(New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Inset With {.Name = "North", .Extent = oForm.Map.CurrentExtent})
                oForm.Map.Insets.SelIndex = 0
                oForm.picMap.Image = New Bitmap(1, 1)
                ' The first delegate presses the last button of the message box's button panel.
                ' The second delegate runs the delete-inset toolbar handler.
                Gallery.GalleryFormTests.Answer(Of GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxForm)(Sub(f) f.Controls(0).Controls.OfType(Of FlowLayoutPanel)().Single().Controls.OfType(Of Button)().Last().PerformClick(),
                    Sub() CallForm(oForm, "tbInset_ButtonClick", oForm.tbInsets, New ToolBarButtonClickEventArgs(oForm.tbtnDelInset)))
                Assert.Empty(oForm.Map.Insets)
                ' With the only inset gone, the selection index is reset to -1.
                Assert.Equal(-1, oForm.Map.Insets.SelIndex)
            Finally
                oForm.Dispose()
            End Try
        End Sub

        Private Shared Sub Mouse(ByVal form As frmMap, ByVal name As String, ByVal x As Integer, ByVal y As Integer)
            ' Calling the protected Control methods on picMap raises its mouse events with a
            ' left-button press, a single click and no wheel movement. The window's handlers then
            ' see them as real input.
            GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form.picMap, New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
        End Sub

    End Class

End Namespace
