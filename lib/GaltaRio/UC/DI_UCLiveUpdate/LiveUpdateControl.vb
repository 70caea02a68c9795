Namespace GaltaRio.UC.DI_UCLiveUpdate

    ''' <summary>The "live update" button of the About box: looks for a newer version on the version site.</summary>
    Public Class LiveUpdateControl
        Inherits UserControl

        ''' <summary>An update was downloaded into the update folder and is ready to install.</summary>
        Public Event UpdateDownloaded(ByVal sender As Object, ByVal e As EventArgs)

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
            ' Looking up and downloading an update from the version site belongs to the live update job (A-J20).
            Throw New NotImplementedException()
        End Sub

    End Class

End Namespace
