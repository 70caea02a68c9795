' Holds the form's public properties and its load and close handlers. The write-only setters and
' the two read/write properties only store values in backing fields. Loading sizes and places the
' form from the primary screen, applies optional adaptation images, then builds the toolbar,
' language strings, report lists and tabs. Closing reads the saved preference file, merges its
' recent-database list into the global preferences and writes them back to the same file.
Imports System.Windows.Forms
Imports GaltaRio.Lib.DI_LibCon.Enumerations
Imports System.IO
Imports System.Globalization.DateTimeFormatInfo
Imports Infragistics.Win.UltraWinGrid
Imports GaltaRio.Lib.DI_LibBAL.Utility

Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference


Imports GaltaRio.Lib.DI_LibSDMX
Imports GaltaRio.Lib.DI_LibSDMX.Query


Imports System.Windows.Forms.ToolBarButton
Imports GaltaRio.Lib.DI_LibCon
Imports System.Data.OleDb
Imports System.Xml

Partial Public Class frmReports

    ''' <summary>
    ''' Write-only, so callers can supply the connection, but nothing outside the class can read it
    ''' back through this property.
    ''' </summary>
    Public WriteOnly Property DbConnection() As GaltaRio.Lib.DI_LibDAL.Connection.DIConnection
        Set(ByVal value As GaltaRio.Lib.DI_LibDAL.Connection.DIConnection)
            _DbConnection = value
        End Set
    End Property

    Public WriteOnly Property DbQuery() As GaltaRio.Lib.DI_LibDAL.Queries.DIQueries
        Set(ByVal value As GaltaRio.Lib.DI_LibDAL.Queries.DIQueries)
            _DbQuery = value
        End Set
    End Property

    Public WriteOnly Property DbUserPreference() As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference
        Set(ByVal value As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference)
            _DbUserPreference = value
        End Set
    End Property

    Public Property SelcetedReport() As String
        Get
            Return _SelcetedReport
        End Get
        Set(ByVal value As String)
            _SelcetedReport = value
        End Set
    End Property

    Public Property ReportType() As Report.ReportType
        Get
            Return _ReportType
        End Get
        Set(ByVal value As Report.ReportType)
            _ReportType = value
        End Set
    End Property

    Private Sub frmReports_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim loOldPref As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference
        Dim liCounter As Integer
        ' The preference file is read again so the recent-database list stored on disk is the one
        ' that wins when the file is rewritten below.
        loOldPref = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.Load(Path.Combine(gsFldrSystem, "Pref.xml"), goAdaptation.DirectoryLocation.Language)
        liCounter = 0
        If IsNothing(goUserPreference.MRU.MRUDatabase) Then
            loOldPref.MRU.MRUDatabase = New List(Of String)
        End If

        ' Entries from the file overwrite the in-memory list position by position, and extra
        ' entries are appended. In-memory entries past the file's count are kept: in-memory
        ' [A,B,C] with file [X,Y] saves as [X,Y,C].
        Do While (liCounter < loOldPref.MRU.MRUDatabase.Count)
            If (liCounter < goUserPreference.MRU.MRUDatabase.Count) Then
                goUserPreference.MRU.MRUDatabase(liCounter) = loOldPref.MRU.MRUDatabase(liCounter)
            Else
                goUserPreference.MRU.MRUDatabase.Add(loOldPref.MRU.MRUDatabase(liCounter))
            End If

            liCounter = liCounter + 1
        Loop

        goUserPreference.Save(Path.Combine(gsFldrSystem, "Pref.xml"))
    End Sub

    Private Sub frmReports_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ProjHeight As Integer
        Dim ProjWidth As Integer
        Dim ileftMargin As Integer
        Dim iTopMargin As Integer
        Dim bgImagePath As String
        Dim logoImagePath As String

        ' The form takes 80% of the screen with a 10% margin on each side, so it sits centred. For
        ' a 1920-pixel-wide screen, the width is 1920 - 384 = 1536 and the left margin is 192.
        ProjWidth = Screen.PrimaryScreen.Bounds.Width - ((Screen.PrimaryScreen.Bounds.Width * 20) / 100)
        ProjHeight = Screen.PrimaryScreen.Bounds.Height - ((Screen.PrimaryScreen.Bounds.Height * 20) / 100)
        ileftMargin = (Screen.PrimaryScreen.Bounds.Width * 10) / 100
        iTopMargin = (Screen.PrimaryScreen.Bounds.Height * 10) / 100

        Me.Size = New Size(ProjWidth, ProjHeight)
        Me.Location = New Point(ileftMargin, iTopMargin)

        bgImagePath = Path.Combine(gsFldrAdaptaionImages, "diReports/direports_background.jpg")
        logoImagePath = Path.Combine(gsFldrAdaptaionImages, "diReports/direports_logo.png")

        ' Both images are optional: a missing file is skipped, and a file that fails to load
        ' leaves the control without an image, without stopping the load.
        If Not String.IsNullOrEmpty(bgImagePath) AndAlso File.Exists(bgImagePath) Then
            Try
                Me.pnlTop.BackgroundImage = Image.FromFile(bgImagePath)
            Catch ex As Exception

            End Try

        End If
        If Not String.IsNullOrEmpty(logoImagePath) AndAlso File.Exists(logoImagePath) Then
            Try
                Me.picLogo.Image = Image.FromFile(logoImagePath)
            Catch ex As Exception

            End Try

        End If

        ' The custom-reports tab is removed before the remaining tabs are set up.
        Me.RtlTCReports.TabPages.Remove(tpCustom)
        With DI5_ToolBar1
            .BackColor = ColorTranslator.FromHtml(goAdaptation.Graphics.ToolbarBgColor)
            .LoadToolBarControl()
        End With
        ApplyLanguageStrings()
        SetStandardReportList()
        SetAdvancedReportList()

        ' Only when a report type was remembered, and this relies on trvCustomReports already
        ' having a selected node whose Tag is passed on.
        If msLastSelectedReportType.Length <> 0 Then
            FillCustomReportsList(msLastSelectedReportType, Me.trvCustomReports.SelectedNode.Tag)
        End If
        Me.pnlReportsBottom.Height = 35

        Me.RtlTCReports.SelectedIndex = 0

        SetReportToolbar()
        Me.Icon = goFrmMain.Icon

        ' The standard-reports tab is added or removed only after the report lists and toolbar are
        ' in place.
        If IsReportAvailable() Then
            addTabStandardReports()
        Else
            removeTabStandardReports()
        End If

    End Sub

End Class
