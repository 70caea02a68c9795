' Shows a report workbook in a SpreadsheetGear control inside a window sized from the primary
' screen. The caller sets ReportFileWPath before the form loads, and Load then sizes the window,
' opens the workbook, sets the title and applies language settings.
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports System.Threading
Imports System.Globalization
Imports System.Windows.Forms

Public Class frmReportView

    Dim _ReportFileWPath As String = String.Empty

    ''' <summary>
    ''' Must be set before the form is shown, since Load reads it for both the workbook and the
    ''' title.
    ''' </summary>
    Public WriteOnly Property ReportFileWPath() As String
        Set(ByVal value As String)
            _ReportFileWPath = value
        End Set
    End Property

    Private Sub frmReportView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The window takes 80 percent of each screen dimension and is offset by 10 percent, which
        ' centres it. On a 1920-pixel-wide screen this gives a width of 1536 and a left edge of
        ' 192.
        Dim nWidth As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 20 / 100)
        Dim nHeight As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 20 / 100)

        Dim nLeft As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 10 / 100
        Dim nTop As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 10 / 100

        Me.Size = New System.Drawing.Size(nWidth, nHeight)
        Me.Location = New System.Drawing.Point(nLeft, nTop)

        LoadSpreadsheetGear()

        Me.Text = DILanguage.GetLanguageString("ADVANCED_REPORTS") & " - " & System.IO.Path.GetFileNameWithoutExtension(_ReportFileWPath)

        ApplyLanguageSettings()

    End Sub

    Private Sub LoadSpreadsheetGear()

        Dim CultureInfo As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        ' The workbook loads under en-US. The saved culture is restored in the outer Finally.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

        Try
            moSpreadSheet.GetLock()
            Try
                ' The control is locked while its workbook is swapped, and any previously open
                ' workbook is closed before the new one is loaded.
                If Not IsNothing(moSpreadSheet.ActiveWorkbook) Then moSpreadSheet.ActiveWorkbook.Close()
                moSpreadSheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(_ReportFileWPath)
                moSpreadSheet.ActiveWorkbook.DisplayDrawingObjects = SpreadsheetGear.DisplayDrawingObjects.DisplayShapes
            Finally
                moSpreadSheet.ReleaseLock()
            End Try
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfo
        End Try

    End Sub

    Private Sub ApplyLanguageSettings()
        UC.Common.CommonUtility.ApplyFont(Me)
        pnlMain.Mirrored = DILanguage.IsRTL()
        pnlBottom.Mirrored = DILanguage.IsRTL()

        Dim loToolTip As New ToolTip()
        loToolTip.SetToolTip(btnClose, DILanguage.GetLanguageString("CLOSE"))
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        ' Closing through this button always reports Cancel to a caller that used ShowDialog.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()

    End Sub
End Class
