Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search
Imports GaltaRio.UC.Common

Namespace GaltaRio.UC.DI_UCGalleryKeywordManager

    ''' <summary>
    ''' Edits the keywords of gallery presentations in the gallery catalogue: the keywords they
    ''' all have are shown one per line; on OK each presentation keeps its other keywords and gets
    ''' the edited ones instead.
    ''' </summary>
    Public Class frmGalleryKeywordManager
        Inherits Form

        ''' <summary>The gallery catalogue database.</summary>
        Public GalleryDBPath As String = String.Empty
        ''' <summary>Comma-separated NIds of the presentations whose keywords are edited.</summary>
        Public PresNIdsForUpdate As String = String.Empty

        ''' <summary>
        ''' Loads the keyword string of each presentation NId in PresNIdsForUpdate from the gallery
        ''' catalogue at GalleryDBPath and intersects them into moCommonKeywords. The text box shows
        ''' that intersection, one keyword per line. btnOK_Click depends on OnLoad having run first:
        ''' for each presentation it removes exactly the keywords in moCommonKeywords and then
        ''' appends the edited ones. A keyword deleted from the box therefore disappears from every
        ''' presentation, while keywords only some of them had are kept. Keyword strings are parsed
        ''' by KeywordList and written back joined with ", ".
        ''' </summary>
        Private ReadOnly lblPresentations As New Label
        Private ReadOnly txtKeywords As New TextBox
        Private WithEvents btnOK As New Button
        Private ReadOnly btnCancel As New Button
        ''' <summary>
        ''' Intersection built in OnLoad; btnOK_Click uses it to know which stored keywords the text
        ''' box stood for.
        ''' </summary>
        Private moCommonKeywords As New List(Of String)

        Public Sub New()
            Me.Text = CommonUtility.LanguageText("KEYWORD_MANAGER", "Keyword Manager")
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New Size(360, 300)
            lblPresentations.SetBounds(10, 10, 340, 40)
            txtKeywords.Multiline = True
            txtKeywords.AcceptsReturn = True
            txtKeywords.ScrollBars = ScrollBars.Vertical
            txtKeywords.SetBounds(10, 55, 340, 195)
            btnOK.Text = CommonUtility.LanguageText("OK", "OK")
            btnOK.SetBounds(194, 262, 75, 26)
            btnCancel.Text = CommonUtility.LanguageText("CANCEL", "Cancel")
            btnCancel.SetBounds(275, 262, 75, 26)
            btnCancel.DialogResult = DialogResult.Cancel
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
            Me.Controls.AddRange(New Control() {lblPresentations, txtKeywords, btnOK, btnCancel})
        End Sub

        ''' <summary>
        ''' Blank entries are skipped, so "3, 5," gives 3 and 5; CInt tolerates the spaces, but a
        ''' non-numeric entry makes it throw.
        ''' </summary>
        Private Function PresentationIds() As List(Of Integer)
            Dim oIds As New List(Of Integer)
            For Each sId As String In PresNIdsForUpdate.Split(","c)
                If sId.Trim().Length > 0 Then oIds.Add(CInt(sId))
            Next
            Return oIds
        End Function

        ''' <summary>
        ''' Splits on commas and line breaks, trims, and drops blanks and repeats while keeping
        ''' first-seen order, e.g. "a, b" + newline + "b,,c" gives a, b, c; comparison is
        ''' case-sensitive, so "Map" and "map" both stay.
        ''' </summary>
        Private Shared Function KeywordList(ByVal keywords As String) As List(Of String)
            Dim oList As New List(Of String)
            For Each sKeyword As String In keywords.Split(New Char() {","c, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                If sKeyword.Trim().Length > 0 AndAlso Not oList.Contains(sKeyword.Trim()) Then oList.Add(sKeyword.Trim())
            Next
            Return oList
        End Function

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            Dim oNames As New List(Of String)
            ' Nothing means no presentation has been seen yet, so the first list is taken whole
            ' and later lists can only narrow it.
            moCommonKeywords = Nothing
            Using oCatalogue As New GalleryCatalogue(GalleryDBPath)
                For Each iId As Integer In PresentationIds()
                    Dim oKeywords As List(Of String) = KeywordList(oCatalogue.GetKeywords(iId))
                    If moCommonKeywords Is Nothing Then
                        moCommonKeywords = oKeywords
                    Else
                        ' Keeps only keywords this presentation also has, e.g. {a,b,c} then
                        ' {b,c,d} leaves {b,c}.
                        moCommonKeywords.RemoveAll(Function(s) Not oKeywords.Contains(s))
                    End If
                    oNames.Add(IO.Path.GetFileNameWithoutExtension(CStr(oCatalogue.Scalar("SELECT Pres_Name FROM Presentation WHERE Pres_NId = @p0", iId))))
                Next
            End Using
            ' With no NIds the box stays empty and OK removes nothing, only adds what was typed.
            If moCommonKeywords Is Nothing Then moCommonKeywords = New List(Of String)
            lblPresentations.Text = String.Join(", ", oNames.ToArray())
            txtKeywords.Text = String.Join(Environment.NewLine, moCommonKeywords.ToArray())
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            Dim oEdited As List(Of String) = KeywordList(txtKeywords.Text)
            Using oCatalogue As New GalleryCatalogue(GalleryDBPath)
                For Each iId As Integer In PresentationIds()
                    Dim oKeywords As List(Of String) = KeywordList(oCatalogue.GetKeywords(iId))
                    ' Stored {a,b,x}, common {a,b}, edited {b,c}: removing a and b leaves {x}, and
                    ' the additions below give {x,b,c}, written as "x, b, c".
                    oKeywords.RemoveAll(Function(s) moCommonKeywords.Contains(s))
                    For Each sKeyword As String In oEdited
                        If Not oKeywords.Contains(sKeyword) Then oKeywords.Add(sKeyword)
                    Next
                    oCatalogue.SetKeywords(iId, String.Join(", ", oKeywords.ToArray()))
                Next
            End Using
            ' btnOK has no DialogResult of its own, so the dialog closes only here, after every
            ' presentation was written; an exception in the loop leaves it open.
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
