Imports System.IO
Imports System.Xml
Imports GaltaRio.Lib.DI_LibBAL.Utility.Search
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.UC.Common

    ''' <summary>
    ''' A free-text search box over the open database: Enter or the button searches the text with
    ''' FreeText and reports the indicator, area, time period and source NIds it found.
    ''' </summary>
    Friend Class FreeTextSearchBox
        Inherits UserControl

        ''' <summary>
        ''' The four arguments are the NId lists read from FreeText after a search. All are empty
        ''' when no connection is set.
        ''' </summary>
        Public Event SearchChanged(ByVal indicatorNIds As String, ByVal areaNIds As String, ByVal timePeriodNIds As String, ByVal sourceNIds As String)

        ''' <summary>
        ''' WithEvents is what lets the Handles clauses below bind to these controls.
        ''' </summary>
        Private WithEvents txtSearch As New TextBox
        Private WithEvents btnSearch As New Button
        Private moFreeText As FreeText
        Private msAutoCompleteFile As String = String.Empty

        Public Sub New()
            ' The fill box is added before the right-docked button. Docking lays out the
            ' later-added button first, so it takes the right edge and the box fills the rest.
            btnSearch.Dock = DockStyle.Right
            btnSearch.Width = 60
            btnSearch.Text = LanguageText("SEARCH", "Search")
            txtSearch.Dock = DockStyle.Fill
            txtSearch.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            txtSearch.AutoCompleteSource = AutoCompleteSource.CustomSource
            Me.Controls.Add(txtSearch)
            Me.Controls.Add(btnSearch)
            Me.Height = txtSearch.PreferredHeight + 4
        End Sub

        Private Shared Function LanguageText(ByVal key As String, ByVal englishText As String) As String
            Return CommonUtility.LanguageText(key, englishText)
        End Function

        ''' <summary>
        ''' If either argument is Nothing, the search object is dropped. DoSearch then reports empty
        ''' lists instead of searching.
        ''' </summary>
        Public Sub SetConnection(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries)
            If dbConnection Is Nothing OrElse dbQueries Is Nothing Then
                moFreeText = Nothing
            Else
                moFreeText = New FreeText(dbConnection, dbQueries)
            End If
        End Sub

        ''' <summary>
        ''' This re-reads the caption after a language change, using the same key and fallback as
        ''' the constructor.
        ''' </summary>
        Public Sub ApplyLanguageSettings()
            btnSearch.Text = LanguageText("SEARCH", "Search")
        End Sub

        Public Sub Clear()
            txtSearch.Text = String.Empty
        End Sub

        ''' <summary>
        ''' Adds the words searched before (an XML list of Item elements) to the list; the words
        ''' searched in this session stay (the file is written at exit).
        ''' </summary>
        Public Sub LoadAutoComplete(ByVal fileName As String)
            ' The name is kept even when the file is missing, so SaveAutoComplete can create it
            ' later.
            msAutoCompleteFile = fileName
            If String.IsNullOrEmpty(fileName) OrElse Not File.Exists(fileName) Then Exit Sub
            Try
                Dim oDoc As New XmlDocument
                oDoc.Load(fileName)
                ' Only Item children of an AutoComplete root are read; other shapes add nothing.
                ' Only XmlException is caught, so IO errors reach the caller.
                For Each oNode As XmlNode In oDoc.SelectNodes("/AutoComplete/Item")
                    If Not txtSearch.AutoCompleteCustomSource.Contains(oNode.InnerText) Then txtSearch.AutoCompleteCustomSource.Add(oNode.InnerText)
                Next
            Catch ex As XmlException
                ' An unreadable list starts empty and is written anew on save.
            End Try
        End Sub

        Public Sub SaveAutoComplete()
            ' Nothing is saved until LoadAutoComplete has supplied a file name.
            If String.IsNullOrEmpty(msAutoCompleteFile) Then Exit Sub
            Dim oDoc As New XmlDocument
            Dim oRoot As XmlElement = oDoc.CreateElement("AutoComplete")
            oDoc.AppendChild(oRoot)
            For Each sText As String In txtSearch.AutoCompleteCustomSource
                oRoot.AppendChild(oDoc.CreateElement("Item")).InnerText = sText
            Next
            ' A bare file name gives an empty folder, so no directory is created and the file is
            ' saved relative to the current directory.
            Dim sFolder As String = Path.GetDirectoryName(msAutoCompleteFile)
            If sFolder.Length > 0 AndAlso Not Directory.Exists(sFolder) Then Directory.CreateDirectory(sFolder)
            oDoc.Save(msAutoCompleteFile)
        End Sub

        Private Sub DoSearch()
            ' Blank or whitespace-only text raises no event and is not remembered.
            Dim sText As String = txtSearch.Text.Trim()
            If sText.Length = 0 Then Exit Sub
            ' The word is remembered before searching, so it stays in the list even if the search
            ' throws.
            If Not txtSearch.AutoCompleteCustomSource.Contains(sText) Then txtSearch.AutoCompleteCustomSource.Add(sText)
            If moFreeText Is Nothing Then
                ' No database: the owner is told with empty lists (it offers to open one).
                RaiseEvent SearchChanged(String.Empty, String.Empty, String.Empty, String.Empty)
            Else
                ' The Finally block restores the cursor if Search throws. In that case
                ' SearchChanged is not raised.
                Dim oCursor As Cursor = Me.Cursor
                Me.Cursor = Cursors.WaitCursor
                Try
                    moFreeText.Search(sText)
                Finally
                    Me.Cursor = oCursor
                End Try
                RaiseEvent SearchChanged(moFreeText.IndicatorNIds, moFreeText.AreaNIds, moFreeText.TimePeriodNIds, moFreeText.SourceNIds)
            End If
        End Sub

        Private Sub txtSearch_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtSearch.KeyDown
            If e.KeyCode = Keys.Enter Then
                ' Suppressing the key press stops the Enter keystroke from reaching the text box.
                e.SuppressKeyPress = True
                DoSearch()
            End If
        End Sub

        Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
            DoSearch()
        End Sub

    End Class

End Namespace
