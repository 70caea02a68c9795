Imports GaltaRio.DI_UserInterface
Imports Xunit

Namespace Map

    ''' <summary>The map window's toolbar as the window grows.</summary>
    Public Class MapToolbarTests

        ''' <summary>Buttons that come back from the overflow when the window widens take their own place on the strip.</summary>
        <Fact>
        Public Sub ToolbarKeepsItsButtonsApartWhenTheWindowWidens()
            Dim oForm As New frmMap
            oForm.Map = NewMap()
            Try
                oForm.Show()
                CallForm(oForm, "frmMap_Activated", oForm, EventArgs.Empty)
                Application.DoEvents()
                Dim oStrip As ToolStrip = CType(oForm.DI5_ToolBar1.Controls(0), ToolStrip)
                Assert.Contains(oStrip.Items.Cast(Of ToolStripItem)(), Function(i) i.Placement = ToolStripItemPlacement.Overflow)
                oForm.Bounds = Screen.PrimaryScreen.WorkingArea
                For i As Integer = 1 To 20
                    Application.DoEvents()
                    Threading.Thread.Sleep(25)
                Next
                Dim oShown() As ToolStripItem = oStrip.Items.Cast(Of ToolStripItem)().Where(Function(i) i.Placement = ToolStripItemPlacement.Main).ToArray()
                Assert.Empty(From a In oShown From b In oShown Where a IsNot b AndAlso a.Bounds.IntersectsWith(b.Bounds) Select a.Text & " over " & b.Text)
            Finally
                oForm.Dispose()
            End Try
        End Sub

    End Class

End Namespace
