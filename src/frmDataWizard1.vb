' Hosts the DI wizard control in a large window and connects it to the application's shared state.
' On load it turns wizard mode on, sizes the form to the primary screen, and gives the control the
' global connection, queries, preferences and last gallery location before loading it. Control
' events are passed to the global handlers for the about box, gallery, reports, database browser,
' tour and the graph, map and table wizards. On closing it turns wizard mode off, keeps the
' control's gallery location and copies its user selection back into the global preferences.
Imports GaltaRio.UC.DI_UCDIWizardControl
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports System.Drawing.Rectangle
Imports System.Windows.Forms.Screen
Imports System.Windows.Forms.AutoScaleMode

Public Class frmDataWizard1
    Dim FormLoaded As Boolean = False
    
    Public Sub New()
        MyBase.New()
        ' Mirroring follows the global right-to-left flag and is set before InitializeComponent
        ' builds the controls.
        Mirrored = gbRTL
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub frmDataWizard1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Not FormLoaded Then
            FormLoaded = True
        End If
    End Sub
    Private Sub frmDataWizard1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        gbDIWizardMode = False
        ' The location is kept in a global so the next load of this form can give it back to the
        ' control.
        gsLastSavedPresentationLocation = DiWizard11.LastUsedGalleryLocation

        'Copy data as this form has its copy for temporary changes
        ' If user changes area in this form, then switch to main window
        ' Then Indicator area and Time Period drop down box doesn;t work according to this temporary selection
        ' So just copy back to get data in original object
        goUserPreference.UserSelection.Reset()
        ' The global selection is reset first, then filled from the control's selection, so the
        ' main window's indicator, area and time period lists follow the choices made here.
        goUserPreference.UserSelection.CopyUserSelection(DiWizard11.UserPreference.UserSelection)

        ' Refill ComboBox data this will have lots of UserSelection related data
        RefillIndicatorAreaTimeSource(True, True, True, True)
    End Sub
    Private Sub frmDataWizard1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gbDIWizardMode = True
        Dim nWidth, nHeight As Integer
        Dim nLeft, nTop As Integer

        ' Each size is the screen size less 10%, and each offset is 5%; a 1920x1080 screen gives a
        ' 1728x972 form at (96, 54), with equal margins on all sides.
        nWidth = CInt(Screen.PrimaryScreen.Bounds.Width - Screen.PrimaryScreen.Bounds.Width * 10 / 100)
        nHeight = CInt(Screen.PrimaryScreen.Bounds.Height - Screen.PrimaryScreen.Bounds.Height * 10 / 100)
        nLeft = CInt(Screen.PrimaryScreen.Bounds.Width * 5 / 100)
        nTop = CInt(Screen.PrimaryScreen.Bounds.Height * 5 / 100)
        Me.Size = New System.Drawing.Size(nWidth, nHeight)
        Me.Location = New System.Drawing.Point(nLeft, nTop)
        ' The form is shown with a wait cursor and DoEvents runs so it paints before the slow
        ' control load starts.
        Me.Show()
        Me.SuspendLayout()
        Me.Cursor = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()
        goUserPreference.UserSelection.Reset()
        ' Excel is handed to the control only when the preferences enable it.
        If goUserPreference.General.ShowExcel Then
            DiWizard11.MsExcel = goExcel
        End If
        DiWizard11.DbConnection = goDIConnection
        DiWizard11.DbQueries = goDIQueries

        DiWizard11.UserPreference = goUserPreference

        DiWizard11.LastUsedGalleryLocation = gsLastSavedPresentationLocation
        ' Every property the control needs is set above, before this load call.
        DiWizard11.LoadDIWizardControl(Application.StartupPath, gsFldrGraphTemplate)
        Me.Cursor = Cursors.Default
        Me.ResumeLayout()
    End Sub

    Private Sub DiWizard11_AboutUsInvoke(ByVal sender As Object, ByVal e As EventArgs) Handles DiWizard11.AboutUsInvoke
        Dim oFrmAbout As New frmAbout
        oFrmAbout.ShowDialog()
        oFrmAbout.Dispose()
        oFrmAbout = Nothing
    End Sub

    Private Sub DiWizard11_DatabaseBrowserInvoke(ByVal sender As Object, ByVal e As EventArgs) Handles DiWizard11.DatabaseBrowserInvoke
        ShowOpenDatabase()
        ' Preferences are saved after the database browser closes, so the file keeps any change
        ' made there.
        goUserPreference.Save(System.IO.Path.Combine(gsFldrSystem, "Pref.xml"))
    End Sub

    Private Sub DiWizard11_GalleryInvoke(ByVal sender As Object, ByVal e As EventArgs) Handles DiWizard11.GalleryInvoke
        ShowGallery()
    End Sub

    Private Sub DiWizard11_InvokeDITour(ByVal sender As Object, ByVal e As EventArgs) Handles DiWizard11.InvokeDITour
        Dim sTour As String = GetContentFileName(System.IO.Path.Combine(gsFldrContent, "Tour\"), goAdaptation.Content.TourFileName, goAdaptation.Content.TourFileExtension)
        ' The tour runs only when a file name was found and the file exists.
        If Not String.IsNullOrEmpty(sTour) AndAlso IO.File.Exists(sTour) Then
            RunApplication(sTour)
        End If
    End Sub


    Private Sub DiWizard11_LaunchDataWizardEvent() Handles DiWizard11.LaunchDataWizardEvent

    End Sub
    Private Sub DiWizard11_LaunchGalleryEvent(ByVal Keywords As String) Handles DiWizard11.LaunchGalleryEvent
        ' The keyword is stored before the gallery page opens, so that page can read it.
        gsGalleryKeyword = Keywords
        goFrmMain.ShowRequiredPage("frmgallery")
    End Sub

    Private Sub DiWizard11_LaunchGraphPresentation(ByVal GraphPreview As GaltaRio.UC.DI_UCGraphPreviewControl.GraphPreviewControl) Handles DiWizard11.LaunchGraphPresentation
        ' The chart type is converted once and set on both the global and the control's
        ' preferences, so the two agree even if they are separate objects.
        goUserPreference.Chart.ChartType = GraphPresentation.GetXlChartTypeFromSpreadsheetChartType(GraphPreview.ChartType)
        DiWizard11.UserPreference.Chart.ChartType = GraphPresentation.GetXlChartTypeFromSpreadsheetChartType(GraphPreview.ChartType)
        LaunchGraphWizard(DiWizard11.DbConnection, DiWizard11.DbQueries, DiWizard11.DbDataview, DiWizard11.UserPreference, GraphPreview, False)


    End Sub
    Private Sub DiWizard11_LaunchMapPresentation(ByVal MapPreview As GaltaRio.UC.DI_UCMapPreviewControl.MapPreviewControl) Handles DiWizard11.LaunchMapPresentation
        LaunchMapWizard(DiWizard11.DbConnection, DiWizard11.DbQueries, DiWizard11.DbDataview, DiWizard11.UserPreference, MapPreview, False)

    End Sub

    Private Sub DiWizard11_LaunchTablePresentation(ByVal TablePreview As GaltaRio.UC.DI_UCTablePreviewControl.TablePreviewControl) Handles DiWizard11.LaunchTablePresentation
        LaunchTableWizard(DiWizard11.DbConnection, DiWizard11.DbQueries, DiWizard11.DbDataview, DiWizard11.UserPreference, TablePreview, False)
    End Sub

    Private Sub DiWizard11_ReportInvoke(ByVal sender As Object, ByVal e As EventArgs) Handles DiWizard11.ReportInvoke
        ShowReports()
    End Sub


End Class
