Imports GaltaRio.DI_UserInterface
Imports Xunit

Namespace Map

    ''' <summary>The map window's toolbar as the window grows.</summary>
    Public Class MapToolbarTests

        ''' <summary>Buttons that come back from the overflow when the window widens take their own place on the strip:
        ''' widened from the start size to the screen, or narrowed to 800 pixels and widened to 1100.</summary>
        <Theory>
        <InlineData(0, 0)>
        <InlineData(800, 1100)>
        Public Sub ToolbarKeepsItsButtonsApartWhenTheWindowWidens(ByVal narrowTo As Integer, ByVal widenTo As Integer)
            Dim oForm As New frmMap
            oForm.Map = NewMap()
            Try
                oForm.Show()
                CallForm(oForm, "frmMap_Activated", oForm, EventArgs.Empty)
                Application.DoEvents()
                Dim oStrip As ToolStrip = CType(oForm.DI5_ToolBar1.Controls(0), ToolStrip)
                Assert.Contains(oStrip.Items.Cast(Of ToolStripItem)(), Function(i) i.Placement = ToolStripItemPlacement.Overflow)
                If narrowTo = 0 Then
                    oForm.Bounds = Screen.PrimaryScreen.WorkingArea
                Else
                    oForm.ClientSize = New Size(narrowTo, oForm.ClientSize.Height)
                    Settle()
                    oForm.ClientSize = New Size(widenTo, oForm.ClientSize.Height)
                End If
                Settle()
                Dim oShown() As ToolStripItem = oStrip.Items.Cast(Of ToolStripItem)().Where(Function(i) i.Placement = ToolStripItemPlacement.Main).ToArray()
                Assert.Empty(From a In oShown From b In oShown Where a IsNot b AndAlso a.Bounds.IntersectsWith(b.Bounds) Select a.Text & " over " & b.Text)
            Finally
                oForm.Dispose()
            End Try
        End Sub

        Private Shared Sub Settle()
            For i As Integer = 1 To 20
                Application.DoEvents()
                Threading.Thread.Sleep(25)
            Next
        End Sub

    End Class

End Namespace
