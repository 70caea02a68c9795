Imports System.IO

Namespace GaltaRio.UC.DI_UCWordControl

    ''' <summary>Shows the text of a report document (a plain or rich text file) read-only.</summary>
    Public Class DI_UCWordControl
        Inherits UserControl

        ''' <summary>
        ''' The box fills the control and is read-only, so the loaded report can be selected and
        ''' copied but not edited.
        ''' </summary>
        Private ReadOnly rtbReport As New RichTextBox
        Private msReportFileName As String = String.Empty

        Public Sub New()
            rtbReport.Dock = DockStyle.Fill
            rtbReport.ReadOnly = True
            Me.Controls.Add(rtbReport)
        End Sub

        ''' <summary>The document shown; setting it loads the file.</summary>
        Public Property ReportFileName() As String
            Get
                Return msReportFileName
            End Get
            Set(ByVal value As String)
                ' A null value is stored as empty text, so the getter never returns Nothing.
                msReportFileName = If(value, String.Empty)
                ' The box is cleared before the checks, so an empty name or a missing file leaves
                ' it blank instead of showing the previous document.
                rtbReport.Clear()
                If msReportFileName.Length = 0 OrElse Not File.Exists(msReportFileName) Then Exit Property
                ' The extension test ignores case, so "Report.RTF" loads as rich text; every other
                ' extension is read as plain text.
                If String.Compare(Path.GetExtension(msReportFileName), ".rtf", True) = 0 Then
                    rtbReport.LoadFile(msReportFileName, RichTextBoxStreamType.RichText)
                Else
                    rtbReport.Text = File.ReadAllText(msReportFileName)
                End If
            End Set
        End Property

    End Class

End Namespace
