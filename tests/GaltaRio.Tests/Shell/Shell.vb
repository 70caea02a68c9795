Imports System.IO
Imports System.Reflection
Imports GaltaRio.DI_UserInterface

Namespace Shell

    ''' <summary>What the shell tests share: the started program's main window and its controls.</summary>
    Friend Module Shell

        ''' <summary>Starts the program (once) and shows its main window, whose active page the shell reads.</summary>
        Public Function MainWindow() As frmMain
            Program.Start()
            If Not [Global].goFrmMain.Visible Then
                ' As Global.Main: the window, then its first page.
                [Global].goFrmMain.Show()
                [Global].goFrmMain.ShowRequiredPage("frmHome")
            End If
            Return [Global].goFrmMain
        End Function

        ''' <summary>Clicks as the mouse does: the panels' buttons take no focus, and PerformClick skips those.</summary>
        Public Sub Click(ByVal button As Control)
            GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(button, {EventArgs.Empty})
        End Sub

        ''' <summary>The controls of a type inside a control, in the order they were added.</summary>
        Public Function Controls(Of T As Control)(ByVal parent As Control) As List(Of T)
            Dim oFound As New List(Of T)
            For Each oChild As Control In parent.Controls
                If TypeOf oChild Is T Then oFound.Add(CType(oChild, T))
                oFound.AddRange(Controls(Of T)(oChild))
            Next
            Return oFound
        End Function

        ''' <summary>A copy of the sample database under a new name in a new temp folder.</summary>
        Public Function SampleCopy(ByVal name As String) As String
            Dim sFolder As String = Path.Combine(Path.GetTempPath(), "shell-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(sFolder)
            Dim sFile As String = Path.Combine(sFolder, name)
            File.Copy(Data.QueryParameterTests.SampleDatabase, sFile)
            Return sFile
        End Function

    End Module

End Namespace
