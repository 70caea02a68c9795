Imports System.IO
Imports System.Xml
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.UC.DI_UCToolbarControl
Imports Xunit

Namespace Language

    ''' <summary>The language file gives a text to every caption and message the program reads from it.</summary>
    Public Class LanguageFileTests

        Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", ".."))

        ''' <summary>
        ''' Each key the code of src/ and lib/ reads by a literal name is in the language file:
        ''' as an ID in capitals where it is read through GetElementById, in any case elsewhere.
        ''' </summary>
        <Fact>
        Public Sub LanguageFileHoldsEveryKeyTheCodeReads()
            Dim oScan As New LanguageKeyScan(Root)
            Dim oFile As New XmlDocument
            oFile.Load(Path.Combine(Root, "src", "Adaptation", "Language", "DI_English [en].xml"))
            Dim oIds As New HashSet(Of String)(oFile.DocumentElement.ChildNodes.OfType(Of XmlElement)().Select(Function(e) e.GetAttribute("id")), StringComparer.OrdinalIgnoreCase)
            Dim oMissing As List(Of String) = oScan.Keys.Where(Function(k) If(k.ById, oFile.GetElementById(k.Name.ToUpperInvariant()) Is Nothing, Not oIds.Contains(k.Name))) _
                .GroupBy(Function(k) k.Name).OrderBy(Function(g) g.Key).Select(Function(g) g.Key & " (" & g.First().Place & ")").ToList()
            Assert.True(oScan.Keys.Count > 500, "The scan found only " & oScan.Keys.Count & " keys in " & Root)
            Assert.True(oMissing.Count = 0, "Keys missing from the language file: " & String.Join(", ", oMissing))
        End Sub

        ''' <summary>
        ''' Every toolbar captions each button with the text of the name it shows the button under:
        ''' the data view's Print and the reports' Export Data share a value and keep their own texts.
        ''' </summary>
        <Fact>
        Public Sub ToolbarsCaptionEachButtonByTheNameTheyShowItUnder()
            Program.Start()
            Dim oCaptions As New Dictionary(Of String, String)
            For Each eType As ToolBarType In [Enum].GetValues(GetType(ToolBarType))
                Using oToolbar As New ToolBarControl With {.Type = eType}
                    oToolbar.LoadToolBarControl()
                    For Each oItem As ToolStripItem In CType(oToolbar.Controls(0), ToolStrip).Items
                        oCaptions(eType.ToString() & "." & oItem.Name) = oItem.Text
                    Next
                End Using
            Next
            Assert.Empty(oCaptions.Where(Function(c) c.Value.Length = 0 OrElse c.Value <> DILanguage.GetLanguageString(c.Key.Split("."c)(1))).Select(Function(c) c.Key & " = " & c.Value))
            Assert.Equal("Print", oCaptions("DataView.Print"))
            Assert.Equal("Export data", oCaptions("ReportsView.bbExportData"))
        End Sub

    End Class

End Namespace
