Imports System.IO
Imports System.Xml
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.Lib.DI_LibBAL.UI.DataViewPage

    ' The classification (CLS_) and metadata (MD_) columns the preferences ask for.
    Partial Public Class DIDataView

        ''' <summary>Classification types by the code of their column keys ("CLS_SC_1": sector, level 1).</summary>
        Private Shared ReadOnly ClassificationCodes As New Dictionary(Of String, ICType) From { _
            {"SC", ICType.Sector}, {"GL", ICType.Goal}, {"CF", ICType.CF}, {"TH", ICType.Theme}, _
            {"SR", ICType.Source}, {"IT", ICType.Institution}, {"CN", ICType.Convention}}

        ''' <summary>Per IUSNId, per CLS_ key: the classification shown (IC_NId, IC_Name).</summary>
        Private moClassifications As New Dictionary(Of String, Dictionary(Of String, String()))
        ''' <summary>Per MD_ key: the metadata category it shows and its caption.</summary>
        Private moMetadataFields As New Dictionary(Of String, String())
        ''' <summary>Per kind (IND, AREA, SRC) and NId: the metadata text of each category.</summary>
        Private moMetadata As New Dictionary(Of String, Dictionary(Of String, String))

        Private ReadOnly Property ClassificationKeys() As List(Of String)
            Get
                Return ListItems(moUserPreference.DataView.ICFields).Where(Function(k) k.StartsWith("CLS_") AndAlso k.Split("_"c).Length = 3 AndAlso ClassificationCodes.ContainsKey(k.Split("_"c)(1))).ToList()
            End Get
        End Property

        ''' <summary>
        ''' For each CLS_ key (type and level) and IUS of the selection: the classification at
        ''' that level above a classification of the type the IUS belongs to; one that leads
        ''' through a classification chosen in the preferences (IC*GIds) comes first.
        ''' </summary>
        Private Sub LoadClassifications()
            If ClassificationKeys.Count = 0 Then Exit Sub
            Dim sSQL As String = "SELECT CI.IUSNId, C.IC_NId, C.IC_Parent_NId, C.IC_GId, C.IC_Name, C.IC_Type FROM " & moQueries.TableName("Indicator_Classifications_IUS") & " CI" _
                & " INNER JOIN " & moQueries.LanguageTableName("Indicator_Classifications") & " C ON C.IC_NId = CI.IC_NId" _
                & " WHERE CI.IUSNId IN (SELECT DISTINCT D.IUSNId" & FromClause() & msWhere & ") ORDER BY C.IC_Order, C.IC_Name"
            Dim dtLinks As DataTable = moConnection.ExecuteDataTable(sSQL)
            Dim dtICs As DataTable = moConnection.ExecuteDataTable("SELECT IC_NId, IC_Parent_NId, IC_GId, IC_Name FROM " & moQueries.LanguageTableName("Indicator_Classifications"))
            Dim oICs As Dictionary(Of String, DataRow) = dtICs.Rows.Cast(Of DataRow)().ToDictionary(Function(r) r("IC_NId").ToString())
            For Each sKey As String In ClassificationKeys
                Dim eType As ICType = ClassificationCodes(sKey.Split("_"c)(1))
                Dim iLevel As Integer = CInt(Val(sKey.Split("_"c)(2)))
                Dim oChosen As List(Of String) = ListItems(ChosenGIds(eType))
                For Each oLink As DataRow In dtLinks.Select("IC_Type = " & CInt(eType).ToString())
                    Dim sIUS As String = oLink("IUSNId").ToString()
                    If Not moClassifications.ContainsKey(sIUS) Then moClassifications(sIUS) = New Dictionary(Of String, String())
                    ' The path from the top classification down to the linked one.
                    Dim oPath As New List(Of DataRow)
                    Dim oIC As DataRow = oICs(oLink("IC_NId").ToString())
                    Do
                        oPath.Insert(0, oIC)
                    Loop While oICs.TryGetValue(oIC("IC_Parent_NId").ToString(), oIC)
                    If oPath.Count < iLevel OrElse iLevel < 1 Then Continue For
                    Dim bChosen As Boolean = oPath.Any(Function(r) oChosen.Contains(r("IC_GId").ToString()))
                    If moClassifications(sIUS).ContainsKey(sKey) AndAlso Not (bChosen AndAlso moClassifications(sIUS)(sKey)(2) = "0") Then Continue For
                    moClassifications(sIUS)(sKey) = New String() {oPath(iLevel - 1)("IC_NId").ToString(), oPath(iLevel - 1)("IC_Name").ToString(), If(bChosen, "1", "0")}
                Next
            Next
        End Sub

        Private Function ChosenGIds(ByVal icType As ICType) As String
            With moUserPreference.DataView
                Select Case icType
                    Case ICType.Sector : Return .ICSectorGIds
                    Case ICType.Goal : Return .ICGoalGIds
                    Case ICType.Theme : Return .ICThemeGIds
                    Case ICType.Source : Return .ICSourceGIds
                    Case ICType.Institution : Return .ICInstitutionalGIds
                    Case ICType.Convention : Return .ICConventionGIds
                End Select
            End With
            Return String.Empty
        End Function

        ''' <summary>
        ''' The MD_ keys of the preferences with their category and caption from the mask files of
        ''' the mask folder (IndMask.xml, MapMask.xml, SrcMask.xml: one element per field with an
        ''' ID, the Category of the metadata it shows (else its English caption) and a Caption per
        ''' lang), and the metadata of the selection's indicators, areas (their map layers) and
        ''' sources.
        ''' </summary>
        Private Sub LoadMetadata()
            Dim sKinds(,) As String = {{"IND", "IndMask.xml", moUserPreference.DataView.MetadataIndicatorField}, _
                {"AREA", "MapMask.xml", moUserPreference.DataView.MetadataAreaField}, {"SRC", "SrcMask.xml", moUserPreference.DataView.MetadataSourceField}}
            Dim sLanguage As String = Path.GetFileNameWithoutExtension(moUserPreference.Language.InterfaceLanguage)
            For i As Integer = 0 To sKinds.GetUpperBound(0)
                Dim oKeys As List(Of String) = ListItems(sKinds(i, 2))
                Dim sMask As String = Path.Combine(CStr(msMaskFolder), sKinds(i, 1))
                If oKeys.Count = 0 OrElse Not File.Exists(sMask) Then Continue For
                Dim oMask As New XmlDocument()
                oMask.Load(sMask)
                For Each oField As XmlNode In oMask.DocumentElement.ChildNodes
                    If oField.SelectSingleNode("ID") Is Nothing OrElse Not oKeys.Contains(oField.SelectSingleNode("ID").InnerText) Then Continue For
                    Dim oCaption As XmlNode = oField.SelectSingleNode("Caption[@lang='" & sLanguage.Substring(Math.Max(0, sLanguage.Length - 3), 2) & "']")
                    If oCaption Is Nothing Then oCaption = oField.SelectSingleNode("Caption")
                    ' Without a Category the English caption names the metadata category.
                    Dim oCategory As XmlNode = oField.SelectSingleNode("Category")
                    If oCategory Is Nothing Then oCategory = oField.SelectSingleNode("Caption[@lang='en']")
                    If oCategory Is Nothing Then oCategory = oCaption
                    moMetadataFields(oField.SelectSingleNode("ID").InnerText) = New String() {sKinds(i, 0), If(oCategory Is Nothing, String.Empty, oCategory.InnerText), If(oCaption Is Nothing, String.Empty, oCaption.InnerText)}
                Next
                moMetadata(sKinds(i, 0)) = New Dictionary(Of String, String)
                For Each oRow As DataRow In moConnection.ExecuteDataTable(MetadataSql(sKinds(i, 0))).Rows
                    If IsDBNull(oRow(1)) OrElse oRow(1).ToString().Trim().Length = 0 Then Continue For
                    Dim oInfo As New XmlDocument()
                    oInfo.LoadXml(oRow(1).ToString())
                    For Each oCategory As XmlNode In oInfo.SelectNodes("//Category[@name]")
                        moMetadata(sKinds(i, 0))(oRow(0).ToString() & "|" & oCategory.Attributes("name").Value) = String.Join(" ", oCategory.SelectNodes("Para").Cast(Of XmlNode)().Select(Function(n) n.InnerText).ToArray())
                    Next
                Next
            Next
        End Sub

        ''' <summary>NId and metadata XML of the selection's indicators, areas (through their layers) or sources.</summary>
        Private Function MetadataSql(ByVal kind As String) As String
            Select Case kind
                Case "IND"
                    Return "SELECT Indicator_NId, Indicator_Info FROM " & moQueries.LanguageTableName("Indicator") & " WHERE Indicator_NId IN (SELECT DISTINCT IUS.Indicator_NId" & FromClause() & msWhere & ")"
                Case "AREA"
                    Return "SELECT AM.Area_NId, MM.Metadata_Text FROM " & moQueries.TableName("Area_Map") & " AM INNER JOIN " & moQueries.LanguageTableName("Area_Map_Metadata") & " MM ON MM.Layer_NId = AM.Layer_NId" _
                        & " WHERE AM.Area_NId IN (SELECT DISTINCT D.Area_NId" & FromClause() & msWhere & ")"
                Case Else
                    Return "SELECT IC_NId, IC_Info FROM " & moQueries.LanguageTableName("Indicator_Classifications") & " WHERE IC_NId IN (SELECT DISTINCT D.Source_NId" & FromClause() & msWhere & ")"
            End Select
        End Function

        ''' <summary>The CLS_ and MD_ columns of the data table, captioned.</summary>
        Private Sub AddExtraColumns(ByVal data As DataTable)
            For Each sKey As String In ClassificationKeys
                Dim sParts() As String = sKey.Split("_"c)
                data.Columns.Add(sKey, GetType(String)).Caption = DILanguage.GetLanguageString(ClassificationCodes(sParts(1)).ToString()) & " " & sParts(2)
            Next
            For Each oField As KeyValuePair(Of String, String()) In moMetadataFields
                data.Columns.Add(oField.Key, GetType(String)).Caption = oField.Value(2)
            Next
        End Sub

        Private Sub FillExtraColumns(ByVal row As DataRow)
            Dim oICs As Dictionary(Of String, String()) = Nothing
            If moClassifications.TryGetValue(row("IUSNId").ToString(), oICs) Then
                For Each oIC As KeyValuePair(Of String, String()) In oICs
                    row(oIC.Key) = oIC.Value(1)
                Next
            End If
            For Each oField As KeyValuePair(Of String, String()) In moMetadataFields
                Dim sNId As String = row(MetadataNIdColumn(oField.Value(0))).ToString()
                Dim sText As String = Nothing
                If moMetadata(oField.Value(0)).TryGetValue(sNId & "|" & oField.Value(1), sText) Then row(oField.Key) = sText
            Next
        End Sub

        Private Shared Function MetadataNIdColumn(ByVal kind As String) As String
            Select Case kind
                Case "IND" : Return "Indicator_NId"
                Case "AREA" : Return "Area_NId"
                Case Else : Return "IC_NId"
            End Select
        End Function

        ''' <summary>IUSNId and, per CLS_ key, the IC_NId shown.</summary>
        Private Function BuildIUSICNIdInfo() As DataTable
            Dim dtInfo As DataTable = moData.DefaultView.ToTable("IUSICNIdInfo", True, "IUSNId")
            For Each sKey As String In ClassificationKeys
                dtInfo.Columns.Add(sKey, GetType(Integer))
            Next
            For Each oRow As DataRow In dtInfo.Rows
                Dim oICs As Dictionary(Of String, String()) = Nothing
                If Not moClassifications.TryGetValue(oRow("IUSNId").ToString(), oICs) Then Continue For
                For Each oIC As KeyValuePair(Of String, String()) In oICs
                    oRow(oIC.Key) = CInt(oIC.Value(0))
                Next
            Next
            Return dtInfo
        End Function

        ''' <summary>Per element of a kind: its NId column and the MD_ columns of that kind.</summary>
        Private Function MetadataTable(ByVal kind As String) As DataTable
            Dim dtMetadata As DataTable = MainDataTable.DefaultView.ToTable("Metadata" & kind, True, MetadataNIdColumn(kind))
            For Each oField As KeyValuePair(Of String, String()) In moMetadataFields.Where(Function(f) f.Value(0) = kind)
                dtMetadata.Columns.Add(oField.Key, GetType(String)).Caption = oField.Value(2)
                For Each oRow As DataRow In dtMetadata.Rows
                    Dim sText As String = Nothing
                    If moMetadata(kind).TryGetValue(oRow(0).ToString() & "|" & oField.Value(1), sText) Then oRow(oField.Key) = sText
                Next
            Next
            Return dtMetadata
        End Function

    End Class

End Namespace
