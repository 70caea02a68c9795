Imports GaltaRio.DI_UserInterface
Imports Xunit

Namespace Map

    ''' <summary>The custom feature layer dialog (frmMapCFL) as the map window's CFL button opens it for a new layer.</summary>
    Public Class MapCustomFeatureLayerTests

        <Fact>
        Public Sub NewLayerGridHeadsItsColumnsWithTheCriterionSymbolLabelAndColour()
            Dim oForm As New frmMapCFL(NewMap(), -1)
            Try
                oForm.Show()
                Assert.Equal({"Area", "Symbol", "Label", "Colour"}, Enumerable.Range(1, 4).Select(Function(i) oForm.dgvCFL.Columns(i).HeaderText).ToArray())
                Assert.NotEqual(DataGridViewContentAlignment.MiddleCenter, oForm.dgvCFL.Columns(1).DefaultCellStyle.Alignment)
                Assert.Equal(DataGridViewContentAlignment.MiddleCenter, oForm.dgvCFL.Columns(3).DefaultCellStyle.Alignment)
            Finally
                oForm.Dispose()
            End Try
        End Sub

    End Class

End Namespace
