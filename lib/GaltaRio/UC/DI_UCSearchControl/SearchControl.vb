Imports System.IO
Imports System.Xml
Imports GaltaRio.UC.Common

Namespace GaltaRio.UC.DI_UCSearchControl

    ''' <summary>
    ''' A search box: a title, the text box with search and cancel buttons, and (for the gallery)
    ''' the advanced search link and the menu of presentation types.
    ''' </summary>
    Public Class SearchControl
        Inherits UserControl

        Public Event AdvanceSearchClicked()
        ''' <summary>
        ''' Raised by the search button with the box's untrimmed text, after the trimmed text has
        ''' been added to the suggestions.
        ''' </summary>
        Public Event SearchIconClicked(ByVal SearchText As String)
        Public Event SearchCancelIconClicked()
        ''' <summary>
        ''' Raised only for the Enter key, after the search step, with the untrimmed text.
        ''' </summary>
        Public Event SearchTextBoxKeyDown(ByVal SearchText As String)
        ''' <summary>A presentation type was picked: "all", "table", "graph" or "map".</summary>
        Public Event GalleryAdvOptionClicked(ByVal AdvOptionName As String)

        Private ReadOnly lblTitle As New Label
        Private WithEvents txtSearch As New TextBox
        Private WithEvents btnSearch As New Button
        Private WithEvents btnCancel As New Button
        Private WithEvents btnOptions As New Button
        Private WithEvents lnkAdvance As New LinkLabel
        Private ReadOnly mnuOptions As New ContextMenuStrip
        ''' <summary>
        ''' Never Nothing, because the setter maps Nothing to "". LoadSearchControl can therefore
        ''' read its Length safely.
        ''' </summary>
        Private msAutoCompleteFilePath As String = String.Empty
        Private mbIsForGallery As Boolean
        Private mbShowAdvanceOption As Boolean

        ''' <summary>One row: the title, the text box, the search, cancel and type buttons, the advanced link.</summary>
        Public Sub New()
            lblTitle.Dock = DockStyle.Left
            lblTitle.AutoSize = True
            lblTitle.TextAlign = ContentAlignment.MiddleLeft
            lblTitle.Padding = New Padding(0, 4, 4, 0)
            lnkAdvance.Dock = DockStyle.Right
            lnkAdvance.AutoSize = True
            lnkAdvance.Padding = New Padding(4, 4, 0, 0)
            txtSearch.Dock = DockStyle.Fill
            txtSearch.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            txtSearch.AutoCompleteSource = AutoCompleteSource.CustomSource
            ' Plain characters stand in for icons on the search, cancel and options buttons.
            btnSearch.Text = "?"
            btnCancel.Text = "x"
            btnOptions.Text = "v"
            For Each sOption As String In New String() {"all", "table", "graph", "map"}
                ' Each item's Tag keeps the untranslated name. GalleryAdvOptionClicked therefore
                ' reports the same value after LoadSearchControl swaps in translated captions.
                mnuOptions.Items.Add(sOption).Tag = sOption
            Next
            ' The menu is not a WithEvents field, so its click handler is attached here.
            AddHandler mnuOptions.ItemClicked, AddressOf mnuOptions_ItemClicked
            ' The text box is added first and docking starts from the last-added control. From
            ' left to right the row reads: title, text box, search, cancel, options, advanced
            ' link.
            Me.Controls.Add(txtSearch)
            For Each btn As Button In New Button() {btnSearch, btnCancel, btnOptions}
                btn.Dock = DockStyle.Right
                btn.Width = 24
                Me.Controls.Add(btn)
            Next
            Me.Controls.Add(lnkAdvance)
            Me.Controls.Add(lblTitle)
            ' Both visibility flags are False at this point, so the link and the options button
            ' start hidden.
            ShowParts()
        End Sub

#Region " Properties "

        ''' <summary>XML file of the texts searched before.</summary>
        Public Property AutoCompleteFilePath() As String
            Get
                Return msAutoCompleteFilePath
            End Get
            Set(ByVal value As String)
                ' A Nothing path is stored as "", which LoadSearchControl treats as "no file".
                msAutoCompleteFilePath = If(value, String.Empty)
            End Set
        End Property

        Public Property IsForGallery() As Boolean
            Get
                Return mbIsForGallery
            End Get
            Set(ByVal value As Boolean)
                mbIsForGallery = value
                ' The options menu button appears only in gallery mode and changes as soon as the
                ' flag is set.
                ShowParts()
            End Set
        End Property

        Public Property SearchText() As String
            Get
                Return txtSearch.Text
            End Get
            Set(ByVal value As String)
                txtSearch.Text = value
            End Set
        End Property

        Public Property SearchTitle() As String
            Get
                Return lblTitle.Text
            End Get
            Set(ByVal value As String)
                lblTitle.Text = value
            End Set
        End Property

        Public Property ShowAdvanceOption() As Boolean
            Get
                Return mbShowAdvanceOption
            End Get
            Set(ByVal value As Boolean)
                mbShowAdvanceOption = value
                ShowParts()
            End Set
        End Property

#End Region

        ''' <summary>Prepares the box: captions, and the texts searched before.</summary>
        Public Sub LoadSearchControl(ByVal showAdvanceOption As Boolean, Optional ByVal isForGallery As Boolean = False)
            ' The fields are set without going through their properties; the ShowParts call at the
            ' end applies both.
            mbShowAdvanceOption = showAdvanceOption
            ' This argument can only turn gallery mode on. False leaves an earlier True in place.
            If isForGallery Then mbIsForGallery = True
            lnkAdvance.Text = CommonUtility.LanguageText("ADVANCED_SEARCH", "Advanced search")
            ' Indexes 0 to 3 are the items added in the constructor, in the order all, table,
            ' graph, map.
            mnuOptions.Items(0).Text = CommonUtility.LanguageText("ALL", "All")
            mnuOptions.Items(1).Text = CommonUtility.LanguageText("TABLE", "Table")
            mnuOptions.Items(2).Text = CommonUtility.LanguageText("GRAPH", "Graph")
            mnuOptions.Items(3).Text = CommonUtility.LanguageText("MAP", "Map")
            ' Suggestions are rebuilt on each load, so texts added by earlier searches are dropped
            ' unless the file holds them.
            txtSearch.AutoCompleteCustomSource.Clear()
            If msAutoCompleteFilePath.Length > 0 AndAlso File.Exists(msAutoCompleteFilePath) Then
                ' Only XmlException is caught. A file that does not parse gives no suggestions,
                ' while other errors, such as I/O failures, still propagate.
                Try
                    Dim oDoc As New XmlDocument
                    oDoc.Load(msAutoCompleteFilePath)
                    ' The file is expected to have a root AutoComplete element with Item children.
                    ' The inner text of each Item becomes one suggestion.
                    For Each oNode As XmlNode In oDoc.SelectNodes("/AutoComplete/Item")
                        txtSearch.AutoCompleteCustomSource.Add(oNode.InnerText)
                    Next
                Catch ex As XmlException
                End Try
            End If
            ShowParts()
        End Sub

        ''' <summary>Ends the busy look of the box after a search.</summary>
        Public Sub HideProcessingImage()
            ' Undoes the cursors set by Search, giving the text box back its I-beam.
            txtSearch.Cursor = Cursors.IBeam
            Me.Cursor = Cursors.Default
        End Sub

        Private Sub ShowParts()
            lnkAdvance.Visible = mbShowAdvanceOption
            btnOptions.Visible = mbIsForGallery
        End Sub

        Private Sub Search()
            ' The wait cursor stays until HideProcessingImage. The handlers below call that only
            ' after raising their event, so it covers the time listeners take.
            Me.Cursor = Cursors.WaitCursor
            Dim sText As String = txtSearch.Text.Trim()
            ' Each trimmed text is added once; blank text and repeats are skipped. For example, "
            ' map " and "map" give a single suggestion.
            If sText.Length > 0 AndAlso Not txtSearch.AutoCompleteCustomSource.Contains(sText) Then txtSearch.AutoCompleteCustomSource.Add(sText)
        End Sub

        Private Sub txtSearch_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtSearch.KeyDown
            If e.KeyCode <> Keys.Enter Then Exit Sub
            ' SuppressKeyPress stops the text box from handling the Enter key itself.
            e.SuppressKeyPress = True
            Search()
            ' Listeners get the raw text, not the trimmed form that was stored as a suggestion.
            RaiseEvent SearchTextBoxKeyDown(txtSearch.Text)
            HideProcessingImage()
        End Sub

        Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
            Search()
            RaiseEvent SearchIconClicked(txtSearch.Text)
            HideProcessingImage()
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            ' The text is cleared before the event, so listeners already see an empty SearchText.
            txtSearch.Text = String.Empty
            RaiseEvent SearchCancelIconClicked()
        End Sub

        Private Sub btnOptions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOptions.Click
            ' Opens the menu just below the button, aligned with its left edge.
            mnuOptions.Show(btnOptions, New Point(0, btnOptions.Height))
        End Sub

        Private Sub lnkAdvance_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkAdvance.LinkClicked
            RaiseEvent AdvanceSearchClicked()
        End Sub

        Private Sub mnuOptions_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
            ' The Tag holds the untranslated name, for example "graph", whatever the translated
            ' caption reads.
            RaiseEvent GalleryAdvOptionClicked(CStr(e.ClickedItem.Tag))
        End Sub

    End Class

End Namespace
