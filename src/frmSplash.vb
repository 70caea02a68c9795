' Bootstraps the application behind a splash form. On Load, command-line arguments choose the
' adaptation folder and sidebar mode, then settings and preferences load, the stock folder is
' prepared, the main form is created and titled, and the splash closes itself. A progress bar
' widens as each stage completes. If the first setup block fails, the application exits before the
' second block runs. Mouse handlers let the user drag the splash, and a double-click closes it.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing.Text

Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.UC.DI_UCMessageBoxControl

Partial Public Class frmSplash

    ''' <summary>
    ''' Negated point where the mouse was pressed, relative to the form. MouseMove adds it to the
    ''' screen cursor position to get the form's new top-left corner.
    ''' </summary>
    Private mouse_offset As Point
    Public Sub New()
        InitializeComponent()
        ' Wired here rather than with Handles. Without it mouse_offset stays (0,0) and dragging
        ' would pin the form's corner to the cursor.
        AddHandler MouseDown, AddressOf frmSplash_MouseDown
    End Sub

    Private Sub frmSplash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form is shown and made visible before the long setup work, so the splash appears
        ' while Load is still running.
        Show()
        Visible = True

        Dim boolDone As Boolean = False
        Try
            Dim sArgs() As String = GetCommandLineArgs(Environment.CommandLine)
            ' An empty first argument means no adaptation folder was given. Startup exits if it
            ' runs under GALTARIO_DIRECTORY or if no adaptation folder is found next to the
            ' executable; otherwise the Lite setup is initialised.
            If String.IsNullOrEmpty(sArgs(0)) = True Then
                If Application.StartupPath.Contains(GALTARIO_DIRECTORY) = True Then
                    MessageBoxControl.ShowMsg(DIMessage.DepolyDILite, Msg_IconType.Error, Msg_ButtonType.OK, True)
                    Application.Exit()
                    Exit Sub
                Else
                    If String.IsNullOrEmpty(GetAdaptationFolder(Application.StartupPath)) = True Then
                        MessageBoxControl.ShowMsg(DIMessage.DepolyDILite, Msg_IconType.Error, Msg_ButtonType.OK, True)
                        Application.Exit()
                        Exit Sub
                    Else
                        IntializeGaltaRioLite()
                    End If
                End If
            Else
                ' An explicit first argument becomes the adaptation folder and turns off the Lite
                ' setup.
                IsDILiteSetup = False
                gsFldrAdaptation = sArgs(0)
            End If

            Dim sSidebarMode As String = String.Empty
            ' The sidebar mode is read only when there are exactly two arguments. For example,
            ' {folder, "dxn"} becomes "DXN", which selects docked Comments.
            If sArgs.Length > 1 And sArgs.Length < 3 Then
                sSidebarMode = sArgs(1).ToUpper
            End If

            ' Any other value, including empty, resets the sidebar to None and undocked.
            Select Case sSidebarMode
                Case "DXN"
                    geDXType = [Global].DXType.Comments
                    gbDX_DockWindow = True
                Case Else
                    geDXType = [Global].DXType.None
                    gbDX_DockWindow = False
            End Select

            ' With three or more arguments, the second is a presentation file path. The third must
            ' name a PresentationType member, or Enum.Parse throws and the catch below exits.
            If sArgs.Length > 2 Then
                gbSidebarSpecialMode = True
                gsSidebarPresentationFilePath = sArgs(1)
                gsSidebarPresentationType = CType([Enum].Parse(GetType(Presentation.PresentationType), sArgs(2)), Presentation.PresentationType)
            End If

            ' Clear DX size for Initialization
            giDX_FrmWidth = 0
            giDX_FrmHeight = 0
            LoadAdaptationSettings()

            pnlProgress.BringToFront()
            ' The progress bar is a stretched picture box that starts 1 pixel wide and widens
            ' through SetProgress.
            With picProgress
                .SizeMode = PictureBoxSizeMode.StretchImage
                .Width = 1
            End With
            LoadUserPrefrences(True)
            SetCommonControlsProperties()
            SetDALObjects()
        Catch ex As Exception
            ' Any setup failure shows the error, requests exit and leaves Load, so the main form
            ' is never built.
            ShowErrorMessage(ex)
            Application.Exit()
            gsFldrAdaptation = Application.StartupPath
            Exit Sub
        End Try

        Try
            If Not Directory.Exists(gsFldrStock) Then
                Directory.CreateDirectory(gsFldrStock)
            End If
            ' The Temp subfolder is recreated empty on each start. gsFldrStock is joined directly
            ' to "Temp", so it must end with a separator. Failures here are ignored.
            Try
                If Directory.Exists(gsFldrStock & "Temp") = True Then
                    Directory.Delete(gsFldrStock & "Temp", True)
                End If
                Directory.CreateDirectory(gsFldrStock & "Temp")
            Catch ex As Exception
                'Don't halt execution if this fails
            End Try

            SetProgress(20)

            goFrmMain = New frmMain
            goFrmMain.ActivateForm()
            ' Forms are preloaded and the dataset name is added to the title only when a
            ' connection exists. For Access, the title shows the database file name without its
            ' extension.
            If Not IsNothing(goDIConnection) Then
                SetProgress(35)
                PreloadForms(True, False, False, False, False, False)
                SetProgress(90)
                Dim sConnection As String = String.Empty
                If goUserPreference.Database.SelectedConnectionDetail.ServerType = GaltaRio.Lib.DI_LibDAL.Connection.DIServerType.Access Then
                    sConnection = Path.GetFileNameWithoutExtension(goUserPreference.Database.SelectedConnectionDetail.DbName)
                Else
                    sConnection = goUserPreference.Database.SelectedDatasetName
                End If

                If IsDILiteSetup = True Then
                    goFrmMain.Text = goAdaptation.ApplicationLevel.ApplicationName & " Lite " & goAdaptation.ApplicationLevel.ApplicationVersion & " - " & sConnection
                Else
                    goFrmMain.Text = goAdaptation.ApplicationLevel.ApplicationName & " " & goAdaptation.ApplicationLevel.ApplicationVersion & " - " & sConnection
                End If
            Else
                ' Without a connection, the stored dataset and connection selection are cleared.
                goUserPreference.Database.SelectedDatasetName = String.Empty
                goUserPreference.Database.SelectedConnectionDetail = Nothing
                If IsDILiteSetup = True Then
                    goFrmMain.Text = goAdaptation.ApplicationLevel.ApplicationName & " Lite " & goAdaptation.ApplicationLevel.ApplicationVersion
                Else
                    goFrmMain.Text = goAdaptation.ApplicationLevel.ApplicationName & " " & goAdaptation.ApplicationLevel.ApplicationVersion
                End If
            End If

            ' Show followed by Hide runs the browser's load during startup while SplashLoad is
            ' set.
            Dim oFrm As New frmDatabaseBrowser
            oFrm.SplashLoad = True
            oFrm.Show()
            oFrm.Hide()
            Dim MyIcon As Bitmap
            ' The icon is built from the bitmap's handle, and the bitmap is disposed after the
            ' icon is created.
            MyIcon = CType(Bitmap.FromFile(gsFldrAdaptaionImages & "DI.ico"), Bitmap)
            goFrmMain.Icon = System.Drawing.Icon.FromHandle(MyIcon.GetHicon())
            MyIcon.Dispose()

            SetProgress(95)
            If String.IsNullOrEmpty(goUserPreference.Sound.SoundFile) = False Then
                PlaySelSound()
            End If
            SetProgress(100)
            Me.Close()
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Width is that percentage of the panel; for example, 35 with a 400-pixel panel gives 140.
    ''' Refresh repaints at once because Load is blocking the UI thread. No return value is set.
    ''' </summary>
    Private Function SetProgress(ByVal iCompleted As Integer) As Integer
        picProgress.Width = CInt((iCompleted / 100) * pnlProgress.Width)
        picProgress.Refresh()
    End Function

    Private Sub frmSplash_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        mouse_offset = New Point(-e.X, -e.Y)
    End Sub

    Private Sub frmSplash_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' MousePosition is in screen coordinates. A press at (30,10) with the cursor at
            ' (500,300) moves the form to (470,290).
            Dim mouse_pos As Point = System.Windows.Forms.Control.MousePosition
            mouse_pos.Offset(mouse_offset.X, mouse_offset.Y)
            Me.Location = mouse_pos
        End If
    End Sub

    Private Sub frmSplash_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        Me.Close()
    End Sub

End Class
