Imports System.IO
Imports System.Xml

Namespace DI5_INIFile

    ''' <summary>
    ''' Settings file of sections and keys, kept as XML: the root holds one element per section
    ''' and each section one element per key, whose text is the value, e.g.
    ''' &lt;ini&gt;&lt;locations&gt;&lt;exchange_folder&gt;C:\DX&lt;/exchange_folder&gt;&lt;/locations&gt;&lt;/ini&gt;.
    ''' </summary>
    Public Class DI5_IniFileReader

        Private Const ROOT_ELEMENT As String = "ini"

        Private moDocument As New XmlDocument
        Private msFilePath As String
        Private msOutputFilename As String = String.Empty

        ''' <summary>
        ''' Reads the file; with createIfMissing a missing file starts empty (it is written by
        ''' Save).
        ''' </summary>
        Public Sub New(ByVal filePath As String, Optional ByVal createIfMissing As Boolean = False)
            msFilePath = filePath
            If File.Exists(filePath) Then
                moDocument.Load(filePath)
            ElseIf createIfMissing Then
                moDocument.AppendChild(moDocument.CreateXmlDeclaration("1.0", "utf-8", Nothing))
                moDocument.AppendChild(moDocument.CreateElement(ROOT_ELEMENT))
            Else
                Throw New FileNotFoundException("Settings file not found.", filePath)
            End If
        End Sub

        ''' <summary>
        ''' File Save writes to; the file read when empty.
        ''' </summary>
        Public Property OutputFilename() As String
            Get
                Return msOutputFilename
            End Get
            Set(ByVal value As String)
                msOutputFilename = value
            End Set
        End Property

        ''' <summary>
        ''' Value of a key of a section, or an empty string.
        ''' </summary>
        Public Function GetIniValue(ByVal section As String, ByVal key As String) As String
            Dim oKey As XmlElement = FindElement(FindElement(moDocument.DocumentElement, section), key)
            If oKey Is Nothing Then Return String.Empty
            Return oKey.InnerText
        End Function

        Public Sub SetIniValue(ByVal section As String, ByVal key As String, ByVal value As String)
            Dim oSection As XmlElement = FindElement(moDocument.DocumentElement, section)
            If oSection Is Nothing Then
                oSection = moDocument.CreateElement(XmlConvert.EncodeLocalName(section))
                moDocument.DocumentElement.AppendChild(oSection)
            End If
            Dim oKey As XmlElement = FindElement(oSection, key)
            If oKey Is Nothing Then
                oKey = moDocument.CreateElement(XmlConvert.EncodeLocalName(key))
                oSection.AppendChild(oKey)
            End If
            oKey.InnerText = value
        End Sub

        Public Sub Save()
            If String.IsNullOrEmpty(msOutputFilename) Then
                moDocument.Save(msFilePath)
            Else
                moDocument.Save(msOutputFilename)
            End If
        End Sub

        ''' <summary>
        ''' Child element of the given name, ignoring case.
        ''' </summary>
        Private Shared Function FindElement(ByVal parent As XmlElement, ByVal name As String) As XmlElement
            If parent Is Nothing Then Return Nothing
            Dim sName As String = XmlConvert.EncodeLocalName(name)
            For Each oNode As XmlNode In parent.ChildNodes
                If oNode.NodeType = XmlNodeType.Element AndAlso String.Compare(oNode.LocalName, sName, True) = 0 Then
                    Return CType(oNode, XmlElement)
                End If
            Next
            Return Nothing
        End Function

    End Class

End Namespace
