' Lets the user tick fields in a checkbox tree and returns the choices as comma-separated strings.
' Metadata kinds list the fields read from a mask XML file, and classification kinds load
' indicator classifications from the database level by level. The constructor stores the caller's
' strings, and Load sets the localized title before building the tree. OK rebuilds
' SelectedFieldIds and SelectedGIDs from the check states, while Cancel closes with both
' properties still holding what was passed in. Ticking a node gives every node beneath it the same
' state.
Imports System.Data
Imports System.Xml
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.UC.Common
Imports GaltaRio.UC.DI_UCRTLControl

Public Class frmPropertiesDataField

#Region "Variable Declaration"

    ''' <summary>
    ''' Used only for metadata kinds: a field starts checked when this string contains its full ID
    ''' text anywhere, as a plain substring match.
    ''' </summary>
    Dim msDataViewColumns As String = ""
    ''' <summary>
    ''' After OK, metadata kinds hold the checked tags in tree order; classification kinds hold the
    ''' distinct tree levels of checked nodes, sorted ascending.
    ''' </summary>
    Dim msSelectedFieldIds As String = ""
    ''' <summary>
    ''' Holds IC_GId values. It pre-checks classification nodes, and OK rebuilds it from the checked
    ''' nodes.
    ''' </summary>
    Dim msSelectedGIDs As String = ""

    ''' <summary>
    ''' FillTree converts a member to ICType by subtracting 3, so CLS_SC (value 3) becomes ICType 0;
    ''' inserting or reordering members shifts that mapping.
    ''' </summary>
    Public Enum FieldType
        MD_IND
        MD_AREA
        MD_SRC
        CLS_SC
        CLS_GL
        CLS_CF
        CLS_TH
        CLS_SR
        CLS_IT
        CLS_CN
    End Enum
    Dim meFieldType As FieldType

#End Region

#Region "Constructor"

    Public Sub New(ByVal DataViewColumns As String, ByVal SelectedFieldIds As String, ByVal FieldType As FieldType, Optional ByVal SelectedGIDs As String = "")
        MyBase.New()

        ' The following call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Mirrored = gbRTL
        tvFields.Mirrored = gbRTL
        msDataViewColumns = DataViewColumns
        msSelectedFieldIds = SelectedFieldIds
        meFieldType = FieldType
        msSelectedGIDs = SelectedGIDs
    End Sub

#End Region
   
#Region "Public Properties"

    Public ReadOnly Property SelectedFieldIds() As String
        Get
            Return msSelectedFieldIds
        End Get
    End Property

    Public ReadOnly Property SelectedGIDs() As String
        Get
            Return msSelectedGIDs
        End Get
    End Property

#End Region

#Region "Form Events Handler"

    Private Sub frmPropertiesDataField_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Must run before SetFieldTree, because the metadata root node copies Me.Text as its
        ' caption.
        ApplyLanguageSettings()
        SetFieldTree()
    End Sub

#End Region

#Region "Helper Sub"

    Private Sub ApplyLanguageSettings()
        Dim lxmlFile As XmlDocument = GetLanguageFile()
        Dim lToolTip As New ToolTip

        CommonUtility.ApplyFont(Me)

        'Buttons tooltip setting
        lToolTip.SetToolTip(btnCancel, GetLngStringValue(lxmlFile, "CANCEL"))
        lToolTip.SetToolTip(btnOk, GetLngStringValue(lxmlFile, "OK"))

        ' The title is a category caption, " - ", then a kind caption, e.g. the META_DATA text
        ' followed by the INDICATOR text for MD_IND.
        Select Case meFieldType
            Case FieldType.MD_IND
                Me.Text = GetLngStringValue(lxmlFile, "META_DATA") & " - " & GetLngStringValue(lxmlFile, "INDICATOR")
            Case FieldType.MD_AREA
                Me.Text = GetLngStringValue(lxmlFile, "META_DATA") & " - " & GetLngStringValue(lxmlFile, "AREA")
            Case FieldType.MD_SRC
                Me.Text = GetLngStringValue(lxmlFile, "META_DATA") & " - " & GetLngStringValue(lxmlFile, "SOURCECOMMON")
            Case FieldType.CLS_SC
                Me.Text = GetLngStringValue(lxmlFile, "CLASSIFICATION_INDICATOR") & " - " & GetLngStringValue(lxmlFile, "SECTOR")
            Case FieldType.CLS_GL
                Me.Text = GetLngStringValue(lxmlFile, "CLASSIFICATION_INDICATOR") & " - " & GetLngStringValue(lxmlFile, "GOAL")
            Case FieldType.CLS_CF
                Me.Text = GetLngStringValue(lxmlFile, "CLASSIFICATION_INDICATOR") & " - " & GetLngStringValue(lxmlFile, "CF")
            Case FieldType.CLS_IT
                Me.Text = GetLngStringValue(lxmlFile, "CLASSIFICATION_INDICATOR") & " - " & GetLngStringValue(lxmlFile, "INSTITUTION")
            Case FieldType.CLS_TH
                Me.Text = GetLngStringValue(lxmlFile, "CLASSIFICATION_INDICATOR") & " - " & GetLngStringValue(lxmlFile, "THEME")
            Case FieldType.CLS_SR
                Me.Text = GetLngStringValue(lxmlFile, "CLASSIFICATION_INDICATOR") & " - " & GetLngStringValue(lxmlFile, "SOURCE")
            Case FieldType.CLS_CN
                Me.Text = GetLngStringValue(lxmlFile, "CLASSIFICATION_INDICATOR") & " - " & GetLngStringValue(lxmlFile, "CONVENTION")
        End Select

        lToolTip = Nothing
        lxmlFile = Nothing

    End Sub

    Private Sub SetFieldTree()
        Dim lNode As New TreeNode
        Dim larrFields() As String
        If msSelectedFieldIds <> "" Then
            larrFields = msSelectedFieldIds.Split(","c)
        End If

        ' Either branch leaves exactly one root node, which the Expand call at the end and
        ' btnOk_Click both read as Nodes(0).
        Select Case meFieldType
            Case FieldType.MD_IND, FieldType.MD_AREA, FieldType.MD_SRC
                Dim lSubString As Integer
                lNode = New TreeNode(Me.Text)
                ' Metadata root tag "-1" marks it as a container; btnOk_Click reads only its
                ' children, so this tag is never returned.
                lNode.Tag = "-1"
                tvFields.Nodes.Add(lNode)

                Dim lxmlMaskFile As New XmlDocument
                Dim lstrFilePath As String = ""

                If meFieldType = FieldType.MD_IND Then
                    lstrFilePath = gsFldrFileTemplates & "Metadata\Mask\IndMask.xml"
                    ' Number of leading characters dropped from each ID to make the node tag; with
                    ' 7, a 10-character ID keeps its last 3 characters.
                    lSubString = 7
                ElseIf meFieldType = FieldType.MD_AREA Then
                    lstrFilePath = gsFldrFileTemplates & "Metadata\Mask\MapMask.xml"
                    lSubString = 8
                ElseIf meFieldType = FieldType.MD_SRC Then
                    lstrFilePath = gsFldrFileTemplates & "Metadata\Mask\SrcMask.xml"
                    lSubString = 7
                End If

                lxmlMaskFile.Load(lstrFilePath)
                Dim i As Integer
                For i = 0 To lxmlMaskFile.DocumentElement.ChildNodes.Count - 1
                    ' Each child of the document element is one field and may have one Caption per
                    ' language.
                    Dim lxmlChildNodes As XmlNodeList = lxmlMaskFile.DocumentElement.ChildNodes(i).SelectNodes("Caption")
                    Dim j As Integer
                    For j = 0 To lxmlChildNodes.Count - 1
                        ' The language code is the 2 characters starting 3 from the end, e.g.
                        ' "English [en]" (length 12) gives start 9 and "en". A field with no
                        ' caption in that language gets no node.
                        If lxmlChildNodes(j).Attributes.GetNamedItem("lang").Value = goUserPreference.Language.InterfaceLanguage.Substring(goUserPreference.Language.InterfaceLanguage.Length - 3, 2) Then
                            lNode = New TreeNode(lxmlChildNodes(j).InnerXml)

                            ' The tag comes from the first ID element, so it is what OK writes
                            ' into SelectedFieldIds.
                            lNode.Tag = lxmlMaskFile.DocumentElement.ChildNodes(i).SelectNodes("ID")(0).InnerXml.Substring(lSubString)
                            If msDataViewColumns.Contains(lxmlMaskFile.DocumentElement.ChildNodes(i).SelectNodes("ID")(0).InnerXml) Then
                                lNode.Checked = True
                            Else
                                lNode.Checked = False
                            End If
                            tvFields.Nodes(0).Nodes.Add(lNode)
                        End If
                    Next
                Next

                If Not lxmlMaskFile Is Nothing Then
                    lxmlMaskFile = Nothing
                End If

            Case FieldType.CLS_SC, FieldType.CLS_GL, FieldType.CLS_CF, FieldType.CLS_TH, FieldType.CLS_SR, FieldType.CLS_IT, FieldType.CLS_CN
                FillTree(Me.tvFields)
        End Select
        ' Shows the first level of the tree when the form opens.
        tvFields.Nodes(0).Expand()
    End Sub

    ''' <summary>
    ''' Builds the classification tree depth first. Every node tag is "NId,GId", and the first value
    ''' is the parent id for the child query.
    ''' </summary>
    Private Sub FillTree(ByVal sender As TreeView, Optional ByVal p_ParentNode As TreeNode = Nothing)
        Dim lICType As ICType = CType(meFieldType - 3, ICType)
        Dim lNode As TreeNode
        If IsNothing(p_ParentNode) Then
            lNode = New TreeNode
            lNode.Text = GetLngStringValue(GetLanguageFile, lICType.ToString)
            ' The "-1" before the comma asks the query for top-level classifications; the "-1"
            ' after it keeps the root's GId out of the results.
            lNode.Tag = "-1,-1"

            sender.Nodes.Add(lNode)
            p_ParentNode = lNode
            lNode = Nothing
        Else
            ' A node that already has children is only expanded, which avoids loading its children
            ' a second time.
            If p_ParentNode.GetNodeCount(True) > 0 Then
                p_ParentNode.Expand()
                Exit Sub
            End If
        End If

        ' Only this node's direct children are fetched; recursion below fetches deeper levels, so
        ' there is one query per node.
        Dim lDataView As DataView = goDIConnection.ExecuteDataTable(goDIQueries.IndicatorClassification.GetICForParentNIdAndICType(lICType, CInt(p_ParentNode.Tag.ToString.Split(","c)(0)))).DefaultView
        For Each lDataRowView As DataRowView In lDataView
            lNode = New TreeNode

            lNode.Text = lDataRowView.Item("IC_Name").ToString
            lNode.Tag = lDataRowView.Item("IC_NId").ToString & "," & lDataRowView.Item("IC_GId").ToString
            ' Global classifications are drawn in the configured HTML color, but only when the
            ' user preference enables it.
            If CBool(lDataRowView.Item("IC_Global").ToString()) AndAlso goUserPreference.General.ShowGlobalColor Then _
                lNode.ForeColor = System.Drawing.ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)

            ' Wrapping both sides in commas makes this an exact token match: in "12,5", GId "5"
            ' finds ",5," but GId "2" does not find ",2,".
            If ("," & msSelectedGIDs & ",").IndexOf("," & lDataRowView.Item("IC_GId").ToString() & ",") > -1 Then
                lNode.Checked = True
            End If
            p_ParentNode.Nodes.Add(lNode)

            ' Loads the whole subtree now, so every level exists before the form is shown.
            FillTree(sender, lNode)

            lNode = Nothing
        Next
    End Sub

#End Region

#Region "Form Buttons Event handler"

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Both outputs are cleared first, so nothing ticked means empty strings.
        msSelectedFieldIds = ""
        msSelectedGIDs = ""
        Select Case meFieldType
            Case FieldType.MD_IND, FieldType.MD_AREA, FieldType.MD_SRC
                For Each lNode As TreeNode In tvFields.Nodes(0).Nodes
                    If lNode.Checked Then
                        If msSelectedFieldIds = "" Then
                            msSelectedFieldIds &= lNode.Tag
                        Else
                            msSelectedFieldIds &= "," & lNode.Tag
                        End If
                    End If
                Next

            Case FieldType.CLS_SC, FieldType.CLS_GL, FieldType.CLS_CF, FieldType.CLS_TH, FieldType.CLS_SR, FieldType.CLS_IT, FieldType.CLS_CN
                Dim larrFieldIDList As New ArrayList
                Dim larrGIDs As New ArrayList

                ' Starts at the root's children, so the root itself is never collected.
                NodeIterator(tvFields.Nodes(0), larrFieldIDList, larrGIDs)
                ' Only the level list is sorted; the GId list keeps tree order.
                larrFieldIDList.Sort()

                For j As Integer = 0 To larrFieldIDList.Count - 1
                    If msSelectedFieldIds = "" Then
                        msSelectedFieldIds = CStr(larrFieldIDList(j))
                    Else
                        msSelectedFieldIds &= "," & larrFieldIDList(j)
                    End If
                Next

                For j As Integer = 0 To larrGIDs.Count - 1
                    If msSelectedGIDs = "" Then
                        msSelectedGIDs = CStr(larrGIDs(j))
                    Else
                        msSelectedGIDs &= "," & larrGIDs(j)
                    End If
                Next
        End Select
        ' Callers read SelectedFieldIds and SelectedGIDs after the form closes.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Visits every descendant depth first. For each checked node it adds the node's Level and the
    ''' GId after the comma in its tag, skipping duplicates and skipping a GId of "-1".
    ''' </summary>
    Private Sub NodeIterator(ByVal p_Node As TreeNode, ByRef p_ArrListLevel As ArrayList, ByRef p_ArrListGId As ArrayList)
        Dim lLevel As String = "-1"

        For Each lNode As TreeNode In p_Node.Nodes
            If lNode.Checked = True Then
                If p_ArrListLevel.Contains(lNode.Level) = False Then
                    p_ArrListLevel.Add(lNode.Level)
                End If
                lLevel = CStr(-1)
                lLevel = lNode.Tag.ToString.Split(","c)(1)
                If lLevel <> "-1" Then
                    If p_ArrListGId.Contains(lLevel) = False Then
                        p_ArrListGId.Add(lLevel)
                    End If
                End If
            End If

            NodeIterator(lNode, p_ArrListLevel, p_ArrListGId)
        Next
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

#End Region

    Private Sub tvFields_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFields.AfterCheck
        ' Checking or unchecking a node pushes the same state down to all descendants; a parent's
        ' state never changes when a child changes.
        NodeIteratorCheck(e.Node)
    End Sub

    Private Sub NodeIteratorCheck(ByVal p_Node As TreeNode)
        For Each lNode As TreeNode In p_Node.Nodes
            ' Setting Checked here raises AfterCheck again for the child, which starts another
            ' cascade from that child.
            lNode.Checked = p_Node.Checked
            NodeIteratorCheck(lNode)
        Next
    End Sub
End Class
