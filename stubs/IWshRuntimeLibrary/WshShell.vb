' Stand-in for the Windows Script Host object library (IWshRuntimeLibrary, "WScript.Shell"):
' the shell's special folders and desktop shortcuts, as the program calls them.
' Save writes the shortcut in the Shell Link (.lnk) binary format.
Imports System.IO
Imports System.Text

Namespace IWshRuntimeLibrary

    Public Interface WshShell
        ReadOnly Property SpecialFolders As IWshCollection
        Function CreateShortcut(ByVal PathLink As String) As Object
    End Interface

    Public Interface IWshCollection
        Function Item(ByVal Index As Object) As Object
    End Interface

    Public Interface IWshShortcut
        Property IconLocation As String
        Property TargetPath As String
        Sub Save()
    End Interface

    Public Class WshShellClass
        Implements WshShell

        Private ReadOnly moSpecialFolders As New WshSpecialFolders()

        Public ReadOnly Property SpecialFolders As IWshCollection Implements WshShell.SpecialFolders
            Get
                Return moSpecialFolders
            End Get
        End Property

        Public Function CreateShortcut(ByVal PathLink As String) As Object Implements WshShell.CreateShortcut
            Return New WshShortcut(PathLink)
        End Function

    End Class

    ''' <summary>The shell's special folders by their WSH names ("Desktop", "Programs", ...).</summary>
    Friend Class WshSpecialFolders
        Implements IWshCollection

        Public Function Item(ByVal Index As Object) As Object Implements IWshCollection.Item
            Dim loFolder As Environment.SpecialFolder
            If [Enum].TryParse(CStr(Index), True, loFolder) Then
                ' A Windows shell always has these folders; here the first use makes them.
                Return Directory.CreateDirectory(Environment.GetFolderPath(loFolder)).FullName
            End If
            Return String.Empty
        End Function

    End Class

    Friend Class WshShortcut
        Implements IWshShortcut

        Private ReadOnly msFullName As String
        Private msIconLocation As String = String.Empty
        Private msTargetPath As String = String.Empty

        Public Sub New(ByVal fullName As String)
            msFullName = fullName
        End Sub

        Public Property IconLocation As String Implements IWshShortcut.IconLocation
            Get
                Return msIconLocation
            End Get
            Set(ByVal value As String)
                msIconLocation = value
            End Set
        End Property

        Public Property TargetPath As String Implements IWshShortcut.TargetPath
            Get
                Return msTargetPath
            End Get
            Set(ByVal value As String)
                msTargetPath = value
            End Set
        End Property

        ''' <summary>
        ''' Writes a Shell Link file: the header, a LinkInfo with the target as local base path,
        ''' and the working folder and icon location as Unicode strings.
        ''' </summary>
        Public Sub Save() Implements IWshShortcut.Save
            Const HAS_LINK_INFO As Integer = &H2
            Const HAS_WORKING_DIR As Integer = &H10
            Const HAS_ICON_LOCATION As Integer = &H40
            Const IS_UNICODE As Integer = &H80
            Dim lbTarget As Byte() = Encoding.Default.GetBytes(msTargetPath & ChrW(0))
            Dim lsWorkingDir As String = Path.GetDirectoryName(msTargetPath)

            Using loStream As New FileStream(msFullName, FileMode.Create), loWriter As New BinaryWriter(loStream)
                ' ShellLinkHeader: size, the link CLSID, flags, attributes, times, size, icon, show, hotkey.
                loWriter.Write(&H4C)
                loWriter.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray())
                loWriter.Write(HAS_LINK_INFO Or HAS_WORKING_DIR Or HAS_ICON_LOCATION Or IS_UNICODE)
                loWriter.Write(If(Directory.Exists(msTargetPath), &H10, &H20))
                loWriter.Write(New Byte(23) {})
                loWriter.Write(0)
                loWriter.Write(0)
                loWriter.Write(1)
                loWriter.Write(CShort(0))
                loWriter.Write(New Byte(9) {})

                ' LinkInfo with a VolumeID (fixed drive, empty label) and the local base path.
                Const LINK_INFO_HEADER As Integer = &H1C
                Const VOLUME_ID_SIZE As Integer = &H11
                loWriter.Write(LINK_INFO_HEADER + VOLUME_ID_SIZE + lbTarget.Length + 1)
                loWriter.Write(LINK_INFO_HEADER)
                loWriter.Write(1)
                loWriter.Write(LINK_INFO_HEADER)
                loWriter.Write(LINK_INFO_HEADER + VOLUME_ID_SIZE)
                loWriter.Write(0)
                loWriter.Write(LINK_INFO_HEADER + VOLUME_ID_SIZE + lbTarget.Length)
                loWriter.Write(VOLUME_ID_SIZE)
                loWriter.Write(3)
                loWriter.Write(0)
                loWriter.Write(&H10)
                loWriter.Write(CByte(0))
                loWriter.Write(lbTarget)
                loWriter.Write(CByte(0))

                ' StringData: character count and UTF-16 text, in the order the flags define.
                For Each lsText As String In New String() {lsWorkingDir, msIconLocation}
                    loWriter.Write(CShort(lsText.Length))
                    loWriter.Write(Encoding.Unicode.GetBytes(lsText))
                Next
                loWriter.Write(0)
            End Using
        End Sub

    End Class

End Namespace
