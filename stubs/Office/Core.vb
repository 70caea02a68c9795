' Stand-in for the Office shared type library (Microsoft.Office.Core): the tri-state the
' PowerPoint object model uses for its flags, and the clipboard picture the Office stand-ins
' pass from a copy in one to a paste in another.
Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

    ''' <summary>
    ''' Pictures copied by the Office stand-ins go on the clipboard, and are also kept here:
    ''' Mono's clipboard reports a picture but does not hand it back within the process.
    ''' </summary>
    Friend NotInheritable Class ClipboardPicture

        Private Shared moLast As Image

        Private Sub New()
        End Sub

        Friend Shared Sub SetImage(ByVal picture As Image)
            moLast = picture
            Clipboard.SetImage(picture)
        End Sub

        ''' <summary>The clipboard's picture; Nothing when it holds none.</summary>
        Friend Shared Function GetImage() As Image
            Dim loImage As Image = Clipboard.GetImage()
            If loImage Is Nothing AndAlso Clipboard.ContainsImage() Then loImage = moLast
            Return loImage
        End Function

    End Class

End Namespace
