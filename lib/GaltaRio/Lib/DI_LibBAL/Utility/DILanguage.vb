Imports System.IO
Imports System.Xml

Namespace GaltaRio.Lib.DI_LibBAL.Utility

    ''' <summary>
    ''' Interface texts from the language file (Language\&lt;language name&gt;.xml). The file is an
    ''' XML document whose internal DTD declares the key attribute of its items as an ID, so the
    ''' program can also look keys up with XmlDocument.GetElementById:
    ''' &lt;!DOCTYPE Language [ &lt;!ATTLIST Item id ID #REQUIRED&gt; ]&gt;
    ''' &lt;Language name="English" code="en" rtl="False"&gt;&lt;Item id="OK" value="OK"/&gt;...
    ''' Keys are upper case in the file; lookups ignore case.
    ''' </summary>
    Public Class DILanguage

        Private Const ITEM_VALUE As String = "value"
        Private Const ROOT_RTL As String = "rtl"

        Private Shared moStrings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private Shared mbIsRTL As Boolean = False
        Private Shared msLanguageFilePath As String = String.Empty

        ''' <summary>
        ''' Loads the texts of a language file into memory; they replace the ones loaded before.
        ''' </summary>
        Public Shared Sub Open(ByVal languageFilePath As String)
            Dim oDocument As XmlDocument = ReadLanguageFile(languageFilePath)
            If oDocument Is Nothing Then
                Throw New FileNotFoundException("Language file not found or not readable.", languageFilePath)
            End If
            Dim oStrings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each oNode As XmlNode In oDocument.DocumentElement.ChildNodes
                Dim sKey As String = GetItemKey(oNode)
                If Not String.IsNullOrEmpty(sKey) AndAlso oNode.Attributes(ITEM_VALUE) IsNot Nothing Then
                    oStrings(sKey) = oNode.Attributes(ITEM_VALUE).Value
                End If
            Next
            moStrings = oStrings
            mbIsRTL = IsRTLDocument(oDocument)
            msLanguageFilePath = languageFilePath
        End Sub

        ''' <summary>
        ''' Text of a key in the open language file; an unknown key gives an empty string.
        ''' </summary>
        Public Shared Function GetLanguageString(ByVal key As String) As String
            Dim sValue As String = Nothing
            If Not String.IsNullOrEmpty(key) AndAlso moStrings.TryGetValue(key.Trim(), sValue) Then
                Return sValue
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' Text of a key in the given language document; without a document the open language
        ''' file is used.
        ''' </summary>
        Friend Shared Function GetLanguageString(ByVal languageDocument As XmlDocument, ByVal key As String) As String
            If languageDocument Is Nothing Then Return GetLanguageString(key)
            Dim oElement As XmlElement = languageDocument.GetElementById(key.ToUpperInvariant())
            If oElement IsNot Nothing AndAlso oElement.HasAttribute(ITEM_VALUE) Then
                Return oElement.GetAttribute(ITEM_VALUE)
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' True when the open language is written right to left.
        ''' </summary>
        Public Shared ReadOnly Property IsRTL() As Boolean
            Get
                Return mbIsRTL
            End Get
        End Property

        ''' <summary>The language file open now ("" before Open).</summary>
        Friend Shared ReadOnly Property LanguageFilePath() As String
            Get
                Return msLanguageFilePath
            End Get
        End Property

        ''' <summary>
        ''' Two-letter code of a language name written as "name [code]", e.g. "DI_English [en]"
        ''' gives "en". A name without brackets is returned as it is.
        ''' </summary>
        Public Shared Function GetLanguageCode(ByVal languageName As String) As String
            If String.IsNullOrEmpty(languageName) Then Return String.Empty
            Dim sName As String = Path.GetFileNameWithoutExtension(languageName.Trim())
            Dim iOpen As Integer = sName.LastIndexOf("["c)
            Dim iClose As Integer = sName.LastIndexOf("]"c)
            If iOpen >= 0 AndAlso iClose > iOpen Then
                Return sName.Substring(iOpen + 1, iClose - iOpen - 1).Trim()
            End If
            Return sName
        End Function

        ''' <summary>
        ''' True when the file is a language file: an XML document with at least one keyed item.
        ''' </summary>
        Public Shared Function IsValidLanguageFile(ByVal languageFilePath As String) As Boolean
            Dim oDocument As XmlDocument = ReadLanguageFile(languageFilePath)
            If oDocument Is Nothing OrElse oDocument.DocumentElement Is Nothing Then Return False
            For Each oNode As XmlNode In oDocument.DocumentElement.ChildNodes
                If Not String.IsNullOrEmpty(GetItemKey(oNode)) AndAlso oNode.Attributes(ITEM_VALUE) IsNot Nothing Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Loads a language file with its DTD, or returns Nothing when it is missing or not XML.
        ''' </summary>
        Friend Shared Function ReadLanguageFile(ByVal languageFilePath As String) As XmlDocument
            If String.IsNullOrEmpty(languageFilePath) OrElse Not File.Exists(languageFilePath) Then Return Nothing
            Try
                Dim oSettings As New XmlReaderSettings()
                oSettings.DtdProcessing = DtdProcessing.Parse
                oSettings.XmlResolver = Nothing
                Dim oDocument As New XmlDocument()
                Using oReader As XmlReader = XmlReader.Create(languageFilePath, oSettings)
                    oDocument.Load(oReader)
                End Using
                Return oDocument
            Catch ex As XmlException
                Return Nothing
            End Try
        End Function

        Private Shared Function GetItemKey(ByVal node As XmlNode) As String
            If node.NodeType <> XmlNodeType.Element OrElse node.Attributes Is Nothing Then Return String.Empty
            If node.Attributes("id") IsNot Nothing Then Return node.Attributes("id").Value
            Return String.Empty
        End Function

        Private Shared Function IsRTLDocument(ByVal document As XmlDocument) As Boolean
            Dim oRoot As XmlElement = document.DocumentElement
            If oRoot Is Nothing OrElse Not oRoot.HasAttribute(ROOT_RTL) Then Return False
            Dim sValue As String = oRoot.GetAttribute(ROOT_RTL).Trim()
            Return String.Equals(sValue, "true", StringComparison.OrdinalIgnoreCase) OrElse sValue = "1"
        End Function

    End Class

End Namespace
