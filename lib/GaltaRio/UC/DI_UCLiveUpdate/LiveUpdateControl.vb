Imports System.IO
Imports System.Net

Namespace GaltaRio.UC.DI_UCLiveUpdate

    ''' <summary>
    ''' The "live update" button of the About box: looks for a newer version on the version site
    ''' (DIVersionSitePath, the adaptation's version site; here a stand-in site on this machine) and
    ''' downloads it into the update folder. The site keeps, under a folder named after the
    ''' application, a file version.txt: the latest version on its first line, then the names of the
    ''' files of that version, one a line.
    ''' </summary>
    Public Class LiveUpdateControl
        Inherits UserControl

        ''' <summary>An update was downloaded into the update folder and is ready to install.</summary>
        Public Event UpdateDownloaded(ByVal sender As Object, ByVal e As EventArgs)

        Private Const VERSION_FILE As String = "version.txt"

        Public Adaptation As String
        Public ApplicationName As String
        Public ApplicationPath As String
        Public TempFolder As String
        Public UpdateFolder As String
        Public DIVersionSitePath As String

        Private WithEvents btnUpdate As New Button

        Public Sub New()
            btnUpdate.Dock = DockStyle.Fill
            btnUpdate.Text = Common.CommonUtility.LanguageText("LIVE_UPDATE", "Live update")
            Me.Controls.Add(btnUpdate)
        End Sub

        Public Sub LiveUpdateControl_Load(ByVal applicationName As String, ByVal applicationPath As String, ByVal updateFolder As String, ByVal tempFolder As String)
            Me.ApplicationName = applicationName
            Me.ApplicationPath = applicationPath
            Me.UpdateFolder = updateFolder
            Me.TempFolder = tempFolder
        End Sub

        Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdate.Click
            Dim bDownloaded As Boolean
            Dim oCursor As Cursor = Me.Cursor
            Me.Cursor = Cursors.WaitCursor
            Try
                bDownloaded = DownloadUpdate()
            Catch ex As Exception
                Me.Cursor = oCursor
                DI_UCMessageBoxControl.MessageBoxControl.ShowErrorMessage(ex)
                Exit Sub
            End Try
            Me.Cursor = oCursor
            If bDownloaded Then
                RaiseEvent UpdateDownloaded(Me, EventArgs.Empty)
            Else
                DI_UCMessageBoxControl.MessageBoxControl.ShowCustomMsg(Common.CommonUtility.LanguageText("NO_UPDATE", "This is the latest version."))
            End If
        End Sub

        ''' <summary>
        ''' Downloads the files of the site's version into the update folder when that version is
        ''' newer than the running one; False when it is not.
        ''' </summary>
        Private Function DownloadUpdate() As Boolean
            If String.IsNullOrEmpty(DIVersionSitePath) Then Throw New InvalidOperationException("No version site is set.")
            Dim oSite As New Uri(New Uri(DIVersionSitePath.TrimEnd("/"c) & "/"), ApplicationName & "/")
            Using oClient As New WebClient
                Dim sLines() As String = oClient.DownloadString(New Uri(oSite, VERSION_FILE)).Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                If sLines.Length = 0 OrElse ToVersion(sLines(0)) <= ToVersion(Application.ProductVersion) Then Return False
                Directory.CreateDirectory(UpdateFolder)
                For i As Integer = 1 To sLines.Length - 1
                    Dim sFile As String = sLines(i).Trim()
                    oClient.DownloadFile(New Uri(oSite, sFile), Path.Combine(UpdateFolder, Path.GetFileName(sFile)))
                Next
            End Using
            Return True
        End Function

        ''' <summary>The numbers a version text starts with ("6.1", "1.0.0+build" gives 1.0.0).</summary>
        Private Shared Function ToVersion(ByVal text As String) As Version
            Dim sNumbers As String = System.Text.RegularExpressions.Regex.Match(text.Trim(), "^\d+(\.\d+){0,3}").Value
            Return New Version(If(sNumbers.Contains("."), sNumbers, sNumbers & ".0"))
        End Function

    End Class

End Namespace
