' Drives the classification step of the calculation wizard. It fills the indicator and subgroup
' choices, builds classification trees from the database, picks the default classification for the
' chosen indicator, and writes the subgroup text. InitializeSectorClassIUS seeds the IC combo and
' selects an entry, which raises cbo_IC_SelectedIndexChanged. That handler rebuilds the tree
' through FillClassificationTree and, once mbFormLoad is set, calls SetSectorClassIUS, which
' selects the default node with SearchICTree. meWizardType picks which numbered set of page
' controls is used, and moDESheetInfo collects the indicator, unit, sector and class. Tree node
' tags are written as "NId,GId" by FillClassificationTree and read back by SearchICTree.
Imports GaltaRio.Lib.DI_LibBAL.Data
Imports GaltaRio.Lib.DI_LibBAL.UserInterface
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Utility
Partial Public Class frmCalculates
    Inherits UC.DI_UCRTLControl.RTLForm

#Region "Constant and Varaiables"



#End Region

#Region "frmCalculates Methods"

    ''' <summary>
    ''' Prepares the classification page for the active wizard type. It resets that page's defaults,
    ''' seeds its IC combo, and lists the indicators and subgroups returned by the subgroup query in
    ''' the page's combos.
    ''' </summary>
    Private Sub InitializeSectorClassIUS()
        Dim clsIndicator As ComboBox
        Dim clsSubgroup As ComboBox
        Dim lvwToSet As ListView

        Select Case meWizardType
            Case WizardType.Percent
                clsIndicator = cbo1_3_Indicator
                clsSubgroup = cbo1_3_Subgroup
                lvwToSet = lv1_1_Available
                moDESheetInfo.Unit = txt1_3_Unit.Text
                nud1_3_Decimals.Value = System.Decimal.Zero
                ' Selecting index 0 on a combo with no prior selection raises
                ' SelectedIndexChanged, so cbo_IC_SelectedIndexChanged builds the tree for the
                ' first classification here. msClassification must therefore have at least one
                ' entry.
                cbo1_3_IC.Items.Add(msClassification(0))
                cbo1_3_IC.SelectedIndex = 0
                ' With this separator, node paths join ancestor names with "{}", the same
                ' separator SetSectorClassIUS uses when it builds ClassName and ClassGUID.
                tv1_3_IC.PathSeparator = "{}"

            Case WizardType.HundredMinus
                clsIndicator = cbo2_2_Indicator
                clsSubgroup = cbo2_2_Subgroup
                lvwToSet = lv2_1_Available
                moDESheetInfo.Unit = txt2_2_Unit.Text
                nud2_2_Decimals.Value = System.Decimal.Zero
                cbo2_2_IC.Items.Add(msClassification(0))
                cbo2_2_IC.SelectedIndex = 0
                tv2_2_IC.PathSeparator = "{}"

            Case WizardType.NetIndex
                clsIndicator = cbo3_3_Indicator
                clsSubgroup = cbo3_3_Subgroup
                lvwToSet = lv3_1_Available
                nud3_3_Decimals.Value = System.Decimal.Zero
                nud3_3_Min.Value = System.Decimal.Zero
                ' A net index defaults to the range 0 to 100.
                nud3_3_Max.Value = 100
                cbo3_3_IC.Items.Add(msClassification(0))
                cbo3_3_IC.SelectedIndex = 0
                tv3_3_IC.PathSeparator = "{}"

            Case WizardType.SubTotal
                'Do Nothing

            Case WizardType.CountOutput
                clsIndicator = cbo5_3_Indicator
                clsSubgroup = cbo5_3_Subgroup
                lvwToSet = lv5_1_Available
                cbo5_3_Subgroup.Text = ""
                nud5_3_Decimals.Value = System.Decimal.Zero
                cbo5_3_IC.Items.Add(msClassification(0))
                cbo5_3_IC.SelectedIndex = 0
                tv5_3_IC.PathSeparator = "{}"

            Case WizardType.UserDefinedFormula
                clsIndicator = cbo6_2_Indicator
                clsSubgroup = cbo6_2_Subgroup
                lvwToSet = lv6_1_Available
                nud6_2_Decimals.Value = System.Decimal.Zero

                cbo6_2_IC.Items.Add(msClassification(0))
                cbo6_2_IC.SelectedIndex = 0
                tv6_2_IC.PathSeparator = "{}"
        End Select

        clsIndicator.Items.Clear()
        clsSubgroup.Items.Clear()
        ' New String(0) {} is a one-element array (upper bound 0) whose element is Nothing, so the
        ' sheet info starts with a single empty subgroup slot.
        moDESheetInfo.Subgroup = New String(0) {}
        moDESheetInfo.SubgroupGUID = New String(0) {}
        Dim dv As DataView


        Dim strSelectedIndicatorIdList As String = ""

        ' Joins the indicator ids of all available items, taking each tag's text before the first
        ' underscore. For example, tags "12_3" and "15_7" give "12,15".
        For Each item As ListViewItem In lvwToSet.Items
            If strSelectedIndicatorIdList <> "" Then strSelectedIndicatorIdList = strSelectedIndicatorIdList & ","
            strSelectedIndicatorIdList = strSelectedIndicatorIdList & item.Tag.ToString().Split("_"c)(0)
        Next
        ' The flag is forced to True only while the subgroup query is built. blnShowSubgroup holds
        ' the inverse of the saved value, so negating it again afterwards restores the user's
        ' setting.
        Dim blnShowSubgroup As Boolean = Not goUserPreference.UserSelection.DataViewFilters.ShowSubgroupByIndicator
        goUserPreference.UserSelection.DataViewFilters.ShowSubgroupByIndicator = True
        Dim strSQL As String = goDIQueries.Calculates.GetSubgroupList(goUserPreference.UserSelection)
        dv = goDIConnection.ExecuteDataTable(strSQL).DefaultView
        If Not IsNothing(dv) Then
            For Each dvRow As DataRowView In dv

                ' Contains compares whole strings, so each indicator name and each subgroup value
                ' is listed once, even though rows repeat for every indicator–subgroup pair.
                If Not clsIndicator.Items.Contains(dvRow("Indicator_Name").ToString) Then
                    clsIndicator.Items.Add(dvRow("Indicator_Name").ToString)
                End If

                If Not clsSubgroup.Items.Contains(dvRow("Subgroup_Val").ToString) Then
                    clsSubgroup.Items.Add(dvRow("Subgroup_Val").ToString)
                End If

            Next
        End If
        dv = Nothing
        goUserPreference.UserSelection.DataViewFilters.ShowSubgroupByIndicator = Not blnShowSubgroup
    End Sub

    ''' <summary>
    ''' Records the chosen indicator, unit, sector and class for the active wizard type. It selects
    ''' the default classification node and composes the subgroup text from miSelNId.
    ''' </summary>
    Private Sub SetSectorClassIUS()
        Dim clsSubgroup As ComboBox
        Dim lvwToSet As ListView
        Dim trvToSet As TreeView
        Dim drvRow As DataRowView
        Dim dv As DataView
        Dim iICNID As Integer
        Dim strSelectedIndicatorId As String = ""
        iICNID = 0

        ' Each case that reads Items(0) needs a non-empty selected list. iICNID is the
        ' classification type index taken from the IC combo, not a node id.
        Select Case meWizardType
            Case WizardType.Percent
                clsSubgroup = cbo1_3_Subgroup
                lvwToSet = lv1_1_Selected
                cbo1_3_Indicator.Text = lv1_1_Selected.Items(0).SubItems(0).Text
                moDESheetInfo.Indicator = cbo1_3_Indicator.Text
                iICNID = Me.cbo1_3_IC.SelectedIndex
                trvToSet = Me.tv1_3_IC
            Case WizardType.HundredMinus
                lvwToSet = lv2_1_Selected
                cbo2_2_Indicator.Text = lv2_1_Selected.Items(0).SubItems(0).Text
                moDESheetInfo.Indicator = cbo2_2_Indicator.Text
                iICNID = Me.cbo2_2_IC.SelectedIndex
                trvToSet = Me.tv2_2_IC
            Case WizardType.NetIndex
                clsSubgroup = cbo3_3_Subgroup
                lvwToSet = lv3_1_Selected
                iICNID = Me.cbo3_3_IC.SelectedIndex
                trvToSet = Me.tv3_3_IC
            Case WizardType.SubTotal
                lvwToSet = lv4_1_Selected
                moDESheetInfo.Indicator = lv4_1_Selected.Items(0).SubItems(0).Text
            Case WizardType.CountOutput
                clsSubgroup = cbo5_3_Subgroup
                lvwToSet = lv5_1_Selected
                cbo5_3_Indicator.Text = lv5_1_Selected.Items(0).SubItems(0).Text
                moDESheetInfo.Indicator = cbo5_3_Indicator.Text
                iICNID = Me.cbo5_3_IC.SelectedIndex
                trvToSet = Me.tv5_3_IC
            Case WizardType.UserDefinedFormula
                clsSubgroup = cbo6_2_Subgroup
                iICNID = Me.cbo6_2_IC.SelectedIndex
                trvToSet = Me.tv6_2_IC
        End Select

        If meWizardType = WizardType.UserDefinedFormula Then
            ' Spaces are removed so that each remaining character can be tested as an identifier.
            Dim charFromula = txt6_1_Formula.Text.Replace(" ", "").ToCharArray
            Dim indexOfIdentifier As Integer
            miSelNId.Clear()
            miSelNId2.Clear()
            For i As Integer = 0 To charFromula.Length - 1
                ' A character's position in msIdentifierChar is the index of an item in the
                ' available list. For example, a character at position 2 refers to the third
                ' available item. Only the first identifier found decides the indicator name and
                ' the unit.
                indexOfIdentifier = msIdentifierChar.IndexOf(charFromula(i))
                If indexOfIdentifier > -1 Then
                    If strSelectedIndicatorId = "" Then
                        strSelectedIndicatorId = lv6_1_Available.Items(indexOfIdentifier).Tag.ToString.Split("_"c)(0)
                        cbo6_2_Indicator.Text = lv6_1_Available.Items(indexOfIdentifier).SubItems(0).Text
                        moDESheetInfo.Indicator = cbo6_2_Indicator.Text
                    End If
                    ' miSelNId keeps each referenced item tag once. miSelNId2 stores the matching
                    ' list index in the same order, and both lists are rebuilt on each call.
                    If Not miSelNId.Contains(lv6_1_Available.Items(indexOfIdentifier).Tag) Then
                        miSelNId.Add(lv6_1_Available.Items(indexOfIdentifier).Tag)
                        miSelNId2.Add(indexOfIdentifier)
                    End If
                End If
            Next
            'start for user define formula
            Dim stringSQLString As String = String.Empty
            'This code is used to fill unit
            Dim drcollection As DataView
            stringSQLString = goDIQueries.Calculates.GetUnitList(goUserPreference.UserSelection)

            drcollection = goDIConnection.ExecuteDataTable(stringSQLString).DefaultView
            ' The unit list for the current selection is narrowed to the chosen indicator, and the
            ' first matching row supplies the unit. If nothing matches, the unit is left as it
            ' was.
            drcollection.RowFilter = "Indicator_NId=" & strSelectedIndicatorId
            If drcollection.Count > 0 Then
                Me.txt6_2_Unit.Text = CStr(drcollection(0)("Unit_Name"))
                moDESheetInfo.Unit = txt6_2_Unit.Text
            End If

        ElseIf meWizardType = WizardType.SubTotal Then
            'Selected indicator id of selected list
            strSelectedIndicatorId = lv4_1_Selected.Items(0).Tag.ToString.Split("_"c)(0)
            'This code is used to fill unit
            Dim drcollection As DataView
            Dim stringSQLString As String = String.Empty

            'Get Unit
            stringSQLString = goDIQueries.Calculates.GetUnitList(goUserPreference.UserSelection)
            drcollection = goDIConnection.ExecuteDataTable(stringSQLString).DefaultView
            drcollection.RowFilter = "Indicator_NId=" & strSelectedIndicatorId
            If drcollection.Count > 0 Then
                'Set Unit property on SaveLables page
                'Set Unit property on info page
                'User can change it on SaveLables
                moDESheetInfo.Unit = CStr(drcollection(0)("Unit_Name"))
            End If

            Dim iCounter As Integer

            Dim strQuery As String
            Dim drcollection1 As DataView
            Dim sICNID As String = ""

            'Go through all ICs
            For iCounter = 0 To 6
                ' Classification types 0 through 6 are tried in order. Only the first type that
                ' has any classification for the indicator is used, because of the Exit For that
                ' follows.
                strQuery = goDIQueries.IndicatorClassification.GetICForIndicators(iCounter, strSelectedIndicatorId, Queries.FieldSelection.Heavy)
                drcollection1 = goDIConnection.ExecuteDataTable(strQuery).DefaultView
                If drcollection1.Count >= 1 Then
                    'IC exists for int scenario
                    'get default IC for sector 
                    drcollection1.RowFilter = "IC_Parent_NId= -1"
                    If drcollection1.Count > 0 Then
                        moDESheetInfo.SectorName = CStr(drcollection1(0)("IC_Name"))
                        moDESheetInfo.SectorGUID = CStr(drcollection1(0)("IC_GId"))
                        sICNID = drcollection1(0)("IC_NId")
                        drcollection1.RowFilter = ""
                    End If

                    ' Walks down one branch. Each step filters the children of the current node,
                    ' takes the first, and moves to it. The loop bound is read once from the
                    ' unfiltered row count, so the depth cannot exceed the number of rows. For
                    ' example, root Health (NId 1), then child Nutrition (NId 4), then its child
                    ' Stunting gives SectorName "Health" and ClassName "Nutrition{}Stunting" when
                    ' ClassName starts empty.
                    For i As Integer = 0 To drcollection1.Count - 1
                        'filter with sICNId
                        drcollection1.RowFilter = "IC_Parent_NId=" & sICNID
                        If drcollection1.Count > 0 Then

                            ' Values are appended to whatever ClassGUID and ClassName already
                            ' hold. The "{}" separator is added only when the existing value is
                            ' non-empty.
                            moDESheetInfo.ClassGUID = CStr(moDESheetInfo.ClassGUID & ((IIf(moDESheetInfo.ClassGUID = "", "", "{}")) & drcollection1(0)("IC_GId")))
                            moDESheetInfo.ClassName = CStr(moDESheetInfo.ClassName & ((IIf(moDESheetInfo.ClassName = "", "", "{}")) & drcollection1(0)("IC_Name")))
                            sICNID = drcollection1(0)("IC_NId")

                        Else
                            'get out if no one more classification available
                            Exit For
                        End If



                        drcollection1.RowFilter = ""
                    Next

                    'get out because classification found
                    Exit For
                End If
            Next


        Else
            ' For the remaining types, the indicator id is taken from the first selected item's
            ' tag, before the underscore.
            strSelectedIndicatorId = lvwToSet.Items(0).Tag.ToString.Split("_"c)(0)
        End If

        Dim strSQL As String
        ' Queries the classifications of the chosen type for the indicator and takes the IC_NId of
        ' the last row. It then searches the tree for that node. Nodes(0) is the classification
        ' root added by cbo_IC_SelectedIndexChanged, so only its descendants are compared. If no
        ' node matches, the selection is left unchanged.
        If Not IsNothing(trvToSet) Then
            strSQL = String.Empty
            strSQL = goDIQueries.IndicatorClassification.GetICForIndicators(iICNID, strSelectedIndicatorId, Queries.FieldSelection.ICName)
            dv = goDIConnection.ExecuteDataTable(strSQL).DefaultView
            If Not IsNothing(dv) AndAlso dv.Count > 0 Then
                Dim iDICNID As Integer
                iDICNID = CInt(dv(dv.Count - 1)("IC_NId"))

                Dim bFound As Boolean
                bFound = SearchICTree(iDICNID, trvToSet.Nodes(0))

                If bFound Then
                Else
                    'No Default IC  found in available tree
                End If
            Else
            End If
        End If

        drvRow = Nothing
        dv = Nothing


        ' These types end here and leave the subgroup text untouched.
        If meWizardType = WizardType.HundredMinus Or meWizardType = WizardType.TransformUnit Or meWizardType = WizardType.SubTotal Then
            Exit Sub
        End If
        clsSubgroup.Text = ""
        Dim strQuery2 As String
        strQuery2 = String.Empty
        strQuery2 = goDIQueries.Calculates.Indicator_Subgroup_Selected(True, goUserPreference.UserSelection, goUserPreference.Database.SelectedConnectionDetail.ServerType)
        dv = goDIConnection.ExecuteDataTable(strQuery2).DefaultView
        ' With mbShowSubgroup set, rows match miSelNId on the key "IndicatorNId_SubgroupValNId";
        ' otherwise they match on the indicator id alone. One selected id gives the bare subgroup
        ' value. Several give text such as "[Male] + [Female] + ", and the trailing " + " is
        ' trimmed below.
        For Each drvRow In dv
            If mbShowSubgroup Then
                If miSelNId.Contains(drvRow("Indicator_NId").ToString + "_" + drvRow("Subgroup_Val_NId").ToString) Then
                    If miSelNId.Count = 1 Then
                        clsSubgroup.Text &= drvRow("Subgroup_Val").ToString()
                    Else
                        clsSubgroup.Text &= "[" + drvRow("Subgroup_Val").ToString() + "] + "
                    End If
                End If
            Else
                If miSelNId.Contains(drvRow("Indicator_NId").ToString) Then
                    If miSelNId.Count = 1 Then
                        clsSubgroup.Text &= drvRow("Subgroup_Val").ToString()
                    Else
                        clsSubgroup.Text &= "[" + drvRow("Subgroup_Val").ToString() + "] + "
                    End If
                End If
            End If
        Next
        If clsSubgroup.Text.EndsWith(" + ") Then
            clsSubgroup.Text = clsSubgroup.Text.Substring(0, clsSubgroup.Text.Length - 3)
        End If
        drvRow = Nothing
        dv = Nothing
    End Sub


    ''' <summary>
    ''' Searches depth-first below tvNode for a node whose tag starts with IC_NId, as in "12,abc"
    ''' for 12. The first match becomes the TreeView's selected node, and True is returned. If
    ''' nothing matches, the function ends without a Return and yields Boolean's default, False.
    ''' tvNode itself is not compared.
    ''' </summary>
    Private Function SearchICTree(ByVal IC_NId As Integer, ByVal tvNode As TreeNode) As Boolean
        Dim ictnc As TreeNodeCollection = tvNode.Nodes
        If Not IsNothing(ictnc) Then
            For Each el As TreeNode In ictnc
                If CDbl(el.Tag.ToString.Split(","c)(0)) = IC_NId Then
                    el.TreeView.SelectedNode = el
                    Return True
                ElseIf SearchICTree(IC_NId, el) Then
                    Return True
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' One handler serves all five IC combos, but the tree is chosen by meWizardType, not by
    ''' sender. The tree is rebuilt from scratch each time: a root node named after the
    ''' classification, then every level starting from parent -1. After form load, SetSectorClassIUS
    ''' runs again to select the default node in the new tree.
    ''' </summary>
    Private Sub cbo_IC_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo1_3_IC.SelectedIndexChanged, cbo2_2_IC.SelectedIndexChanged, cbo3_3_IC.SelectedIndexChanged, cbo5_3_IC.SelectedIndexChanged, cbo6_2_IC.SelectedIndexChanged
        Dim tvNode As TreeView
        Dim comIC As ComboBox

        Select Case meWizardType
            Case WizardType.Percent
                tvNode = Me.tv1_3_IC
            Case WizardType.HundredMinus
                tvNode = Me.tv2_2_IC
            Case WizardType.NetIndex
                tvNode = Me.tv3_3_IC
            Case WizardType.SubTotal
                'nothing
            Case WizardType.CountOutput
                tvNode = Me.tv5_3_IC
            Case WizardType.UserDefinedFormula
                tvNode = Me.tv6_2_IC
        End Select
        tvNode.Nodes.Clear()
        comIC = CType(sender, ComboBox)
        miClassificationIndex = comIC.SelectedIndex
        tvNode.Nodes.Add(msClassification(comIC.SelectedIndex))
        FillClassificationTree(comIC.SelectedIndex, -1, tvNode.Nodes(0))
        If mbFormLoad Then
            SetSectorClassIUS()
        End If
        comIC = Nothing
    End Sub

    ''' <summary>
    ''' Recursively loads the classifications of one type under ParentNId, running one query per
    ''' node. Each node's subtree is filled before the node is attached to tvNode. The tag "NID,GId"
    ''' is what SearchICTree parses.
    ''' </summary>
    Private Sub FillClassificationTree(ByVal iClassificationType As Integer, _
                                       ByVal ParentNId As Integer, _
                                       Optional ByVal tvNode As TreeNode = Nothing)
        Dim strQuery As String
        strQuery = String.Empty
        strQuery = goDIQueries.IndicatorClassification.GetICForParentNIdAndICType(iClassificationType, ParentNId)

        Dim dv As DataView
        dv = goDIConnection.ExecuteDataTable(strQuery).DefaultView

        Dim i As Integer
        For i = 0 To dv.Count - 1
            Dim nodICLevel1 As New TreeNode
            nodICLevel1.Text = CStr(dv(i)("IC_Name"))

            nodICLevel1.Tag = dv(i)("IC_NID") & "," & dv(i)("IC_GId")
            ' Global classifications take the user's GlobalColor, read as an HTML color string.
            ' All others are drawn black with alpha 200.
            If CBool(dv(i)("IC_GLOBAL")) Then
                nodICLevel1.ForeColor = System.Drawing.ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
            Else
                nodICLevel1.ForeColor = System.Drawing.Color.FromArgb(200, 0, 0, 0)
            End If
            FillClassificationTree(iClassificationType, CInt(dv(i)("IC_NID")), nodICLevel1)
            tvNode.Nodes.Add(nodICLevel1)
            nodICLevel1 = Nothing
        Next

        dv = Nothing
    End Sub

    ''' <summary>
    ''' Keeps the embedded Excel sized to whichever step panel was resized. Nothing happens when no
    ''' Excel instance exists.
    ''' </summary>
    Private Sub Excel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnl3_4.Resize, pnl1_4.Resize, pnl2_3.Resize, pnl5_4.Resize, pnl6_3.Resize, pnl4_3.Resize
        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
            goExcel.SetAppSize(CType(sender, Control), False, True)
        End If
    End Sub

    ''' <summary>
    ''' Shows the bar and sets its range. Minimum is set before Maximum, and Value is left for the
    ''' caller to set.
    ''' </summary>
    Private Sub SetLocalProgressbar(ByVal oPrgBar As ProgressBar, _
                              ByVal iMinVal As Integer, _
                              ByVal iMaxVal As Integer)
        With oPrgBar
            .Visible = True
            .Minimum = iMinVal
            .Maximum = iMaxVal
        End With
    End Sub


#End Region

End Class
