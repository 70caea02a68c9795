Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.Controls
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.UC.Common

Namespace GaltaRio.UC.DI_UCTopPanelControl

    ''' <summary>
    ''' The main window's top strip: the page buttons (the current page highlighted), the open
    ''' database's name with the menu of recent databases, and the free-text search box.
    ''' </summary>
    Public Class TopPanelControl
        Inherits UserControl

        ''' <summary>
        ''' Raised with the page type stored in the clicked button's Tag. Clicking does not move the
        ''' highlight; the host must set SelectedButtonType for that.
        ''' </summary>
        Public Event ButtonClicked(ByVal clickedButtonType As TopPanelBAL.ButtonType)
        ''' <summary>
        ''' A recent database was chosen. databaseInfo is "1{[]}&lt;file path&gt;" for a file and
        ''' "2{[]}&lt;index in OnlineDatabaseDetails&gt;{[]}&lt;dataset prefix&gt;" for a server dataset.
        ''' </summary>
        Public Event DatabaseSelected(ByVal databaseInfo As String, ByVal databaseName As String)
        ''' <summary>
        ''' Each argument is a comma-separated list of NIds. When the user selection shows IUS, the
        ''' first argument holds IUS NIds instead of indicator NIds.
        ''' </summary>
        Public Event FreeTextSearchChanged(ByVal indicatorNIds As String, ByVal areaNIds As String, ByVal timePeriodNIds As String, ByVal sourceNIds As String)
        ''' <summary>
        ''' Raised by the "More..." item, which is always the last entry of the database menu.
        ''' </summary>
        Public Event MoreClicked()

        ''' <summary>
        ''' Joins the fields of a recent-database entry. CurrentDatabaseInfo builds entries with it
        ''' and DatabaseName splits them with it, so both depend on this same text.
        ''' </summary>
        Private Const SEPARATOR As String = "{[]}"
        ''' <summary>
        ''' The recent list is cut back to this many entries after each insert. For example, 11
        ''' entries become 10, and the oldest one is dropped.
        ''' </summary>
        Private Const MAX_RECENT As Integer = 10

        Private ReadOnly pnlPages As New FlowLayoutPanel
        Private ReadOnly pnlRight As New Panel
        Private WithEvents btnDatabase As New Button
        Private ReadOnly mnuDatabases As New ContextMenuStrip
        Private WithEvents ftsSearch As New FreeTextSearchBox
        ''' <summary>
        ''' Maps each page to its button. Captions, images and the highlight are all applied by
        ''' walking this dictionary.
        ''' </summary>
        Private ReadOnly moButtons As New Dictionary(Of TopPanelBAL.ButtonType, Button)
        Private meSelectedButtonType As TopPanelBAL.ButtonType = TopPanelBAL.ButtonType.Database
        ''' <summary>
        ''' Stays Nothing until LoadTopPanelControl runs. The code that reads it checks for Nothing
        ''' first, or runs only after such a check.
        ''' </summary>
        Private moUserPreference As UserPreference
        Private moConnection As DIConnection
        Private moQueries As DIQueries
        ''' <summary>
        ''' While this is empty, LoadButtonImages leaves every page button without a picture.
        ''' </summary>
        Private msImagesFolder As String = String.Empty

        Public Sub New()
            ' The Fill panel is added before the Right panel. Docking lays out the last-added
            ' control first, so pnlRight takes its 280 pixels and the page buttons fill what is
            ' left.
            pnlPages.Dock = DockStyle.Fill
            ' Keeps all page buttons on a single row instead of wrapping when the strip is narrow.
            pnlPages.WrapContents = False
            pnlPages.Padding = New Padding(4)
            pnlRight.Dock = DockStyle.Right
            pnlRight.Width = 280
            pnlRight.Padding = New Padding(4)
            btnDatabase.Dock = DockStyle.Top
            btnDatabase.TextAlign = ContentAlignment.MiddleLeft
            btnDatabase.AutoEllipsis = True
            ftsSearch.Dock = DockStyle.Bottom
            pnlRight.Controls.Add(btnDatabase)
            pnlRight.Controls.Add(ftsSearch)
            Me.Controls.Add(pnlPages)
            Me.Controls.Add(pnlRight)
            ' The buttons are created and shown in this fixed order. In right-to-left languages
            ' the row runs from the right edge.
            For Each eType As TopPanelBAL.ButtonType In New TopPanelBAL.ButtonType() { _
                TopPanelBAL.ButtonType.Database, TopPanelBAL.ButtonType.Indicators, TopPanelBAL.ButtonType.Area, _
                TopPanelBAL.ButtonType.Time, TopPanelBAL.ButtonType.Source, TopPanelBAL.ButtonType.DataView, _
                TopPanelBAL.ButtonType.Gallery, TopPanelBAL.ButtonType.Reports}
                Dim btn As New DI_UCBottomPanelControl.PanelButton
                ' The page type goes in Tag so the one shared click handler can tell which page
                ' was pressed.
                btn.Tag = eType
                btn.FlatStyle = FlatStyle.Flat
                btn.Size = New Size(84, 64)
                btn.TextImageRelation = TextImageRelation.ImageAboveText
                AddHandler btn.Click, AddressOf PageButton_Click
                moButtons.Add(eType, btn)
                pnlPages.Controls.Add(btn)
            Next
            ' Sets the captions and the reading direction, then highlights the default Database
            ' page.
            ApplyLanguageSettings()
            ShowSelection()
        End Sub

#Region " Properties "

        ''' <summary>The page whose button is highlighted.</summary>
        Public Property SelectedButtonType() As TopPanelBAL.ButtonType
            Get
                Return meSelectedButtonType
            End Get
            Set(ByVal value As TopPanelBAL.ButtonType)
                meSelectedButtonType = value
                ' Each assignment repaints every button, so the previously highlighted page loses
                ' its highlight.
                ShowSelection()
            End Set
        End Property

        ''' <summary>
        ''' Enables or disables the page buttons, the database caption and the search box together.
        ''' </summary>
        Public WriteOnly Property ButtonEnabled() As Boolean
            Set(ByVal value As Boolean)
                For Each btn As Button In moButtons.Values
                    btn.Enabled = value
                Next
                btnDatabase.Enabled = value
                ftsSearch.Enabled = value
            End Set
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' Loads the panel for the open database (conn and queries are Nothing when none is open):
        ''' page pictures from the TopPanel folder of the adaptation images, the database caption,
        ''' the recent databases, and the search box with its autocomplete list.
        ''' </summary>
        Public Sub LoadTopPanelControl(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal userPreference As UserPreference, _
                                       ByVal adaptationImagesFolder As String, ByVal dataFolder As String, ByVal autoCompleteFile As String)
            ' The preferences must be stored before UpdateDBConnectionDetails runs. Without them,
            ' no recent entry is built and the caption shows "Select database".
            moUserPreference = userPreference
            msImagesFolder = adaptationImagesFolder
            LoadButtonImages()
            ftsSearch.LoadAutoComplete(autoCompleteFile)
            UpdateDBConnectionDetails(dbConnection, dbQueries)
        End Sub

        ''' <summary>Shows the database now open and adds it to the recent databases.</summary>
        Public Sub UpdateDBConnectionDetails(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries)
            ' The search box gets the new connection first, so later searches query the database
            ' now open.
            ftsSearch.SetConnection(dbConnection, dbQueries)
            moConnection = dbConnection
            moQueries = dbQueries
            Dim sInfo As String = String.Empty
            ' sInfo stays empty when no database is open, when preferences are missing, or when
            ' the selected connection yields no entry.
            If dbConnection IsNot Nothing AndAlso moUserPreference IsNot Nothing Then sInfo = CurrentDatabaseInfo()
            If sInfo.Length > 0 Then
                Dim oRecent As List(Of String) = moUserPreference.MRU.MRUDatabase
                ' Removes any copy of the entry, comparing without case, and then puts it first.
                ' Reopening a database therefore moves it to the top instead of listing it twice.
                oRecent.RemoveAll(Function(s) String.Compare(s, sInfo, True) = 0)
                oRecent.Insert(0, sInfo)
                ' With 12 entries, RemoveRange(10, 2) drops the two oldest, leaving indexes 0 to
                ' 9.
                If oRecent.Count > MAX_RECENT Then oRecent.RemoveRange(MAX_RECENT, oRecent.Count - MAX_RECENT)
                btnDatabase.Text = DatabaseName(sInfo)
            Else
                btnDatabase.Text = LanguageText("SELECTDATABASE", "Select database")
            End If
        End Sub

        Public Sub SaveFTSAutoCompleteCollectionToFile()
            ftsSearch.SaveAutoComplete()
        End Sub

        Public Sub ClearFreeTextSearch()
            ftsSearch.Clear()
        End Sub

        ''' <summary>
        ''' Each caption comes from PageCaption by the button's page type. The search box applies
        ''' its own language texts.
        ''' </summary>
        Public Sub ApplyLanguageSettings()
            For Each oPair As KeyValuePair(Of TopPanelBAL.ButtonType, Button) In moButtons
                oPair.Value.Text = PageCaption(oPair.Key)
            Next
            ftsSearch.ApplyLanguageSettings()
            ' For right-to-left languages the whole control is mirrored, and the buttons flow from
            ' the right so Database sits at the right edge.
            If GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL Then
                Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
                pnlPages.FlowDirection = FlowDirection.RightToLeft
            Else
                Me.RightToLeft = System.Windows.Forms.RightToLeft.No
                pnlPages.FlowDirection = FlowDirection.LeftToRight
            End If
        End Sub

#End Region

#Region " Private "

        Private Shared Function LanguageText(ByVal key As String, ByVal englishText As String) As String
            Return CommonUtility.LanguageText(key, englishText)
        End Function

        Private Shared Function PageCaption(ByVal eType As TopPanelBAL.ButtonType) As String
            Select Case eType
                Case TopPanelBAL.ButtonType.Database : Return LanguageText("DATABASE", "Database")
                Case TopPanelBAL.ButtonType.Indicators : Return LanguageText("INDICATOR", "Indicator")
                Case TopPanelBAL.ButtonType.Area : Return LanguageText("AREA", "Area")
                Case TopPanelBAL.ButtonType.Time : Return LanguageText("TIMEPERIOD", "Time")
                Case TopPanelBAL.ButtonType.Source : Return LanguageText("SOURCE", "Source")
                Case TopPanelBAL.ButtonType.DataView : Return LanguageText("DATA", "Data")
                Case TopPanelBAL.ButtonType.Gallery : Return LanguageText("GALLERY", "Gallery")
                ' Reports, and any page type not listed above, gets the Reports caption.
                Case Else : Return LanguageText("REPORTS", "Reports")
            End Select
        End Function

        Private Sub LoadButtonImages()
            For Each oPair As KeyValuePair(Of TopPanelBAL.ButtonType, Button) In moButtons
                ' The old picture is cleared first, so an adaptation folder without a given
                ' picture does not keep the previous folder's picture.
                oPair.Value.Image = Nothing
                If String.IsNullOrEmpty(msImagesFolder) Then Continue For
                ' The path is <images folder>\TopPanel\<page type name>.png; for example, the Area
                ' page looks for TopPanel\Area.png.
                Dim sImage As String = Path.Combine(Path.Combine(msImagesFolder, "TopPanel"), oPair.Key.ToString() & ".png")
                If File.Exists(sImage) Then oPair.Value.Image = DI_UCBottomPanelControl.BottomPanelControl.LoadImage(sImage)
            Next
        End Sub

        Private Sub ShowSelection()
            For Each oPair As KeyValuePair(Of TopPanelBAL.ButtonType, Button) In moButtons
                Dim bSelected As Boolean = (oPair.Key = meSelectedButtonType)
                ' The selected page gets a 2-pixel border, the gradient back colour and bold text.
                ' All other pages get no border, a transparent back and regular text.
                oPair.Value.FlatAppearance.BorderSize = If(bSelected, 2, 0)
                oPair.Value.BackColor = If(bSelected, CommonUtility.GradientBackColor2, Color.Transparent)
                oPair.Value.Font = New Font(Me.Font, If(bSelected, FontStyle.Bold, FontStyle.Regular))
            Next
        End Sub

        ''' <summary>The recent-database entry of the database selected in the preferences.</summary>
        Private Function CurrentDatabaseInfo() As String
            Dim oDatabase As UserPreference.DatabasePreference = moUserPreference.Database
            ' Access databases give "1" plus the separator plus DbName. Server databases reuse the
            ' second and third fields of SelectedDbInfo. For example, "x{[]}3{[]}P" becomes
            ' "2{[]}3{[]}P", and fewer than three fields give an empty entry.
            If oDatabase.SelectedConnectionDetail Is Nothing Then Return String.Empty
            If oDatabase.SelectedConnectionDetail.ServerType = DIServerType.MSAccess Then
                Return "1" & SEPARATOR & oDatabase.SelectedConnectionDetail.DbName
            End If
            Dim sParts As String() = Split(oDatabase.SelectedDbInfo, SEPARATOR)
            If sParts.Length < 3 Then Return String.Empty
            Return "2" & SEPARATOR & sParts(1) & SEPARATOR & sParts(2)
        End Function

        ''' <summary>The name shown for a recent-database entry.</summary>
        Private Function DatabaseName(ByVal databaseInfo As String) As String
            ' A two-field entry is a file, so only its file name is shown: "1{[]}C:\d\a.mdb" shows
            ' "a.mdb". Any other entry with fewer than three fields gives an empty name.
            Dim sParts As String() = Split(databaseInfo, SEPARATOR)
            If sParts.Length = 2 Then Return Path.GetFileName(sParts(1))
            If sParts.Length < 3 Then Return String.Empty
            Dim iConnection As Integer
            ' The index must be a number within OnlineDatabaseDetails. The dataset is then found
            ' by prefix, without case. If the index is invalid or no prefix matches, the prefix
            ' itself is shown. This needs moUserPreference to be set.
            If Integer.TryParse(sParts(1), iConnection) AndAlso iConnection >= 0 AndAlso iConnection < moUserPreference.Database.OnlineDatabaseDetails.Count Then
                For Each oDataset As UserPreference.DatabasePreference.DatasetInfo In moUserPreference.Database.OnlineDatabaseDetails(iConnection).OnlineDatasetInfo
                    If String.Compare(oDataset.Prefix, sParts(2), True) = 0 Then Return oDataset.DatasetName
                Next
            End If
            Return sParts(2)
        End Function

        Private Sub PageButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim eType As TopPanelBAL.ButtonType = CType(CType(sender, Button).Tag, TopPanelBAL.ButtonType)
            RaiseEvent ButtonClicked(eType)
        End Sub

        ''' <summary>The database caption opens the menu of recent databases and "More...".</summary>
        Private Sub btnDatabase_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDatabase.Click
            ' The menu is rebuilt on every click, so it always follows the current order of the
            ' recent list.
            mnuDatabases.Items.Clear()
            If moUserPreference IsNot Nothing Then
                For Each sInfo As String In moUserPreference.MRU.MRUDatabase
                    Dim sName As String = DatabaseName(sInfo)
                    ' Entries that resolve to no name, such as malformed ones, get no menu item.
                    If sName.Length = 0 Then Continue For
                    Dim oItem As ToolStripItem = mnuDatabases.Items.Add(sName)
                    ' The full entry travels in Tag so RecentDatabase_Click can pass it on
                    ' unchanged.
                    oItem.Tag = sInfo
                    AddHandler oItem.Click, AddressOf RecentDatabase_Click
                Next
                ' The separator appears only when at least one recent database was listed above
                ' it.
                If mnuDatabases.Items.Count > 0 Then mnuDatabases.Items.Add(New ToolStripSeparator)
            End If
            ' "More..." is added even without preferences, so the menu is never empty.
            AddHandler mnuDatabases.Items.Add(LanguageText("MORE", "More...")).Click, AddressOf More_Click
            ' Opens the menu just below the caption button's bottom edge.
            mnuDatabases.Show(btnDatabase, New Point(0, btnDatabase.Height))
        End Sub

        Private Sub RecentDatabase_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim oItem As ToolStripItem = CType(sender, ToolStripItem)
            ' Passes the stored entry and the name the menu showed.
            RaiseEvent DatabaseSelected(CStr(oItem.Tag), oItem.Text)
        End Sub

        Private Sub More_Click(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent MoreClicked()
        End Sub

        ''' <summary>
        ''' The search finds indicators; a selection that shows IUS gets the IUS of those indicators.
        ''' </summary>
        Private Sub ftsSearch_SearchChanged(ByVal indicatorNIds As String, ByVal areaNIds As String, ByVal timePeriodNIds As String, ByVal sourceNIds As String) Handles ftsSearch.SearchChanged
            ' Indicator NIds are turned into the IUS NIds of those indicators. For example, "5,7"
            ' becomes the IUSNId values of all rows returned for indicators 5 and 7, joined by
            ' commas. If no rows are returned, the indicator list becomes empty.
            If indicatorNIds.Length > 0 AndAlso moUserPreference IsNot Nothing AndAlso moUserPreference.UserSelection.ShowIUS Then
                Dim sIUSNIds As New List(Of String)
                For Each oRow As DataRow In moConnection.ExecuteDataTable(moQueries.IUS.GetIUSFromIndicator(indicatorNIds)).Rows
                    sIUSNIds.Add(oRow("IUSNId").ToString())
                Next
                indicatorNIds = String.Join(",", sIUSNIds.ToArray())
            End If
            ' Raised on every search change, with the indicator list either as given or after
            ' conversion.
            RaiseEvent FreeTextSearchChanged(indicatorNIds, areaNIds, timePeriodNIds, sourceNIds)
        End Sub

#End Region

    End Class

End Namespace
