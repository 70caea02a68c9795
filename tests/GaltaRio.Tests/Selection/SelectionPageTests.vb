Imports System.IO
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports GaltaRio.UC.DI_UCTreeSelectionControl
Imports Xunit

Namespace Selection

    ''' <summary>The indicator and area pages of the started program, with what the settings and the current selection make of their lists.</summary>
    Public Class SelectionPageTests

        ''' <summary>The captions of every node of the tree of a selection control.</summary>
        Private Shared Function Captions(ByVal control As TreeSelectionControl) As String()
            ' AllNodes walks every level of the tree, so captions of indicators nested under
            ' classifications are included, not only the top nodes.
            Return GaltaRio.UC.DI_UCTreeControl.TreeControl.AllNodes(CType(control.DITreeControl.Controls(0), TreeView).Nodes).Select(Function(n) n.Text).ToArray()
        End Function

        ''' <summary>
        ''' An indicator without data rows leaves the tree once Settings → Indicator has "Show
        ''' indicators with missing data" unticked.
        ''' </summary>
        <Fact>
        Public Sub UntickedMissingDataLeavesIndicatorsWithoutDataOutOfTheTree()
            ' The started program's global connection is used, so the rows inserted below go into
            ' the database the program has open, and they are removed again in Finally.
            Dim oMain As frmMain = Shell.MainWindow()
            Dim oDatabase As GaltaRio.Lib.DI_LibDAL.Connection.DIConnection = [Global].goDIConnection
            ' An indicator, one IUS for it, and a link to classification 1 are added without any
            ' data rows. The indicator therefore shows only while indicators without data are
            ' listed.
            oDatabase.ExecuteNonQuery("INSERT INTO UT_Indicator_en (Indicator_NId, Indicator_Name, Indicator_GId, Indicator_Info, Indicator_Global) VALUES (99, 'Unemployment rate', 'IND_UNE', '', 0)")
            oDatabase.ExecuteNonQuery("INSERT INTO UT_Indicator_Unit_Subgroup (IUSNId, Indicator_NId, Unit_NId, Subgroup_Val_NId) VALUES (99, 99, 3, 1)")
            oDatabase.ExecuteNonQuery("INSERT INTO UT_Indicator_Classifications_IUS (IC_IUSNId, IC_NId, IUSNId, RecommendedSource) VALUES (999, 1, 99, 0)")
            ' Both preferences are saved here so that Finally can put them back, whatever the test
            ' changes.
            Dim bWithData As Boolean = [Global].goUserPreference.Indicator.ShowIndicatorWithData
            Dim eClassification As GaltaRio.Lib.DI_LibDAL.Queries.ICType = [Global].goUserPreference.Indicator.DefaultICType
            ' This is a function so that each call reads the tree afresh, after the settings OK
            ' has rebuilt it.
            Dim oIndicators As Func(Of String()) = Function() Captions(oMain.MdiChildren.OfType(Of frmIndicator)().Single().TreeSelectionControlIndicator)
            Try
                ' The preferences are set before the page is shown, so the first tree is built
                ' with them. That tree still lists the new indicator.
                [Global].goUserPreference.Indicator.ShowIndicatorWithData = False
                [Global].goUserPreference.Indicator.DefaultICType = GaltaRio.Lib.DI_LibDAL.Queries.ICType.Sector
                oMain.ShowRequiredPage("frmIndicator")
                ' ActivateForm(True) loads the page's tree, as showing the page in the program
                ' does.
                oMain.MdiChildren.OfType(Of frmIndicator)().Single().ActivateForm(True)
                Assert.Contains(oIndicators(), Function(s) s.StartsWith("Unemployment rate"))
                Using oSettings As New frmProperties()
                    oSettings.Show()
                    oSettings.chkIndicatorWithMissingData.Checked = False
                    ' AnswerMessages answers any message box raised while OK runs, so the click
                    ' does not block.
                    Gallery.GalleryFormTests.AnswerMessages(Sub() oSettings.btnOk.PerformClick())
                End Using
                ' The indicator without data is gone, while one that has data stays. This shows
                ' the tree was filtered, not emptied. StartsWith is used because a caption may
                ' carry more than the name.
                Assert.DoesNotContain(oIndicators(), Function(s) s.StartsWith("Unemployment rate"))
                Assert.Contains(oIndicators(), Function(s) s.StartsWith("Infant mortality rate"))
            Finally
                ' The rows are deleted in the reverse order of the inserts: the classification
                ' link, then the IUS, then the indicator.
                oDatabase.ExecuteNonQuery("DELETE FROM UT_Indicator_Classifications_IUS WHERE IC_IUSNId = 999")
                oDatabase.ExecuteNonQuery("DELETE FROM UT_Indicator_Unit_Subgroup WHERE IUSNId = 99")
                oDatabase.ExecuteNonQuery("DELETE FROM UT_Indicator_en WHERE Indicator_NId = 99")
                [Global].goUserPreference.Indicator.ShowIndicatorWithData = bWithData
                [Global].goUserPreference.Indicator.DefaultICType = eClassification
                ' The restored values are written to Pref.xml in the system folder, so the stored
                ' file matches them too.
                [Global].goUserPreference.Save(Path.Combine([Global].gsFldrSystem, "Pref.xml"))
            End Try
        End Sub

        ''' <summary>
        ''' The area page's auto-select picks the areas that have data for the selected IUS and
        ''' time period: adult literacy (total) has data for North alone in 2005.
        ''' </summary>
        <Fact>
        Public Sub AutoSelectPicksTheAreasWithDataForTheRestOfTheSelection()
            Dim oMain As frmMain = Shell.MainWindow()
            Dim oSelection As UserSelection = [Global].goUserPreference.UserSelection
            ' A clone is taken before the selection is reset. Finally restores it by resetting and
            ' then copying the clone back.
            Dim oBefore As UserSelection = CType(oSelection.Clone(), UserSelection)
            Try
                ' After the reset, the selection holds IUS 13, period 2 and area 5, so area 5 is
                ' chosen before auto-select runs.
                oSelection.Reset()
                oSelection.ShowIUS = True
                oSelection.IndicatorNIds = "13"
                oSelection.TimePeriodNIds = "2"
                oSelection.AreaNIds = "5"
                oMain.ShowRequiredPage("frmArea")
                Dim oArea As TreeSelectionControl = oMain.MdiChildren.OfType(Of frmArea)().Single().TreeSelectionControlArea
                ' The button is found by its caption among all the buttons nested in the area
                ' control.
                Shell.Controls(Of Button)(oArea).Single(Function(b) b.Text = "Auto select").PerformClick()
                ' Auto-select replaces area 5 with area 2, the only area with data for that IUS
                ' and period; it does not add to the selection.
                Assert.Equal("2", oSelection.AreaNIds)
                Assert.Equal({"North"}, oArea.GetSelectedItemsDataTable().Rows.Cast(Of DataRow)().Select(Function(r) r("Area_Name").ToString()).ToArray())
            Finally
                oSelection.Reset()
                oSelection.CopyUserSelection(oBefore)
            End Try
        End Sub

    End Class

End Namespace
