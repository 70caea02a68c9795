' A dialog where the user builds an ordered list of sort fields for a data view by moving column
' entries from an available list to a selected list, setting each to ascending or descending, and
' reordering them. On load, GetSort fills the available list with every sortable column and
' rebuilds the selected list from the saved preference string. Each change to the selected list
' rebuilds msSort through UpdateSortString, and most changes also refresh the header counts
' through ShowSortCount. OK writes msSort back to the user preference only when it differs from
' the saved value, and records that in ChangeRequired for the caller.
Imports GaltaRio.Lib.DI_LibBAL
Imports System.Collections.Generic
Imports GaltaRio.UC
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Utility.XML

Public Class frmDataSort
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Comma-separated "Field ORDER" pairs built from the selected list in display order; a
    ''' Data_Value entry expands into three fields.
    ''' </summary>
    Private msSort As String = ""
    ''' <summary>
    ''' Set only in btnOk_Click, when the sort string actually changed.
    ''' </summary>
    Private mbChangeRequired As Boolean

    Private oToolTip As System.Windows.Forms.ToolTip

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Mirrored = gbRTL
    End Sub

#Region "Properties: ChangeRequired"
    ''' <summary>
    ''' Stays False after Cancel, after closing the window, or after OK with an unchanged sort
    ''' string.
    ''' </summary>
    Public ReadOnly Property ChangeRequired() As Boolean
        Get
            Return mbChangeRequired
        End Get
    End Property
#End Region

#Region "Method - frmDataSort_Load"
    Private Sub frmDataSort_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetSort()
    End Sub
#End Region

#Region "Method - Browse Sort"
    Private Sub GetSort()
        ' A filled available list means setup already ran, so a second Load does not add the
        ' columns and items again.
        If lstSortAvl.Items.Count > 0 Then Exit Sub

        SetPageLayout()
        LoadImages()
        ApplyLanguageSettings()

        ' The first column shows the caption; the two zero-width columns are hidden, and the width
        ' set here is replaced by 500 a few lines below.
        lstSortAvl.Columns.Add(DILanguage.GetLanguageString("SORT"), CInt(0.95 * lstSortAvl.Width), HorizontalAlignment.Left)
        lstSortAvl.Columns.Add("", 0, HorizontalAlignment.Left)
        lstSortAvl.Columns.Add("", 0, HorizontalAlignment.Left)
        lstSortAvl.SmallImageList = goFrmMain.imgLst_16x16
        lstSortAvl.Columns.Item(0).Width = 500

        lstSortSel.Columns.Add(DILanguage.GetLanguageString("SORT"), CInt(0.95 * lstSortSel.Width), HorizontalAlignment.Left)
        lstSortSel.Columns.Add("", 0, HorizontalAlignment.Left)
        lstSortSel.Columns.Add("", 0, HorizontalAlignment.Left)
        lstSortSel.SmallImageList = goFrmMain.imgLst_16x16
        lstSortSel.Columns.Item(0).Width = 500

        ' Keys are the field names written into the sort string; values are the localized captions
        ' shown in both lists.
        Dim dictSort As New Dictionary(Of String, String)

        dictSort.Add("TimePeriod", DILanguage.GetLanguageString("TIMEPERIOD"))
        dictSort.Add("TimePeriodStartDate", DILanguage.GetLanguageString("TIMEPERIOD") & " (" & DILanguage.GetLanguageString("STARTDATE") & ")")
        dictSort.Add("TimePeriodEndDate", DILanguage.GetLanguageString("TIMEPERIOD") & " (" & DILanguage.GetLanguageString("ENDDATE") & ")")
        dictSort.Add("Area_ID", DILanguage.GetLanguageString("AREAID"))
        dictSort.Add("Area_Name", DILanguage.GetLanguageString("AREANAME"))
        dictSort.Add("Indicator_Name", DILanguage.GetLanguageString("INDICATOR"))
        dictSort.Add("Data_Value", DILanguage.GetLanguageString("DATAVALUE"))
        dictSort.Add("Unit_Name", DILanguage.GetLanguageString("UNIT"))
        dictSort.Add("Subgroup_Val", DILanguage.GetLanguageString("SUBGROUP"))
        dictSort.Add("IC_Name", DILanguage.GetLanguageString("SOURCE"))


        'Set default values of Sort order
        For Each strSortColumn As String In dictSort.Keys
            ' Every sortable column goes into the available list as ASC; the selected list is
            ' filled from the saved preference next.
            AddSort(False, strSortColumn, dictSort.Item(strSortColumn), True)
        Next

        'Re-inserting user entries in Sort
        Dim sSort As String() = Split(goUserPreference.DataView.SortFields, ",")
        Dim aryInfo As String()

        For iCount As Int32 = 0 To sSort.Length - 1

            ' Trim drops the space that may follow a comma, so " Area_Name DESC" becomes
            ' {"Area_Name","DESC"}.
            aryInfo = Split(sSort(iCount).Trim, " ")

            ' Data_Value is saved as three fields, and the NumericData entry alone restores it as
            ' a single item; the order comes from finding the exact "NumericData ASC" or
            ' "NumericData DESC" entry in the full list.
            If Array.BinarySearch(aryInfo, "NumericData") >= 0 AndAlso Array.IndexOf(sSort, "NumericData ASC") > -1 Then
                AddSort(True, "Data_Value", dictSort.Item("Data_Value"), True)
            End If

            If Array.BinarySearch(aryInfo, "NumericData") >= 0 AndAlso Array.IndexOf(sSort, "NumericData DESC") > -1 Then
                AddSort(True, "Data_Value", dictSort.Item("Data_Value"), True, "DESC")
            End If

            ' Only "key order" pairs with a known key are restored; DataType, NumericData and
            ' TextualData are not keys, so they add nothing here. Loading mode skips the duplicate
            ' check.
            If aryInfo.Length = 2 And dictSort.ContainsKey(aryInfo(0)) Then
                AddSort(True, aryInfo(0), dictSort.Item(aryInfo(0)), True, aryInfo(1))
            End If

        Next

        ' Rebuilds msSort from the restored list so that OK compares it in the same form it
        ' writes.
        UpdateSortString()

        ShowSortCount()
    End Sub
#End Region

#Region "Method - SetPageLayout()"
    ''' <summary>
    ''' The available panel gets half the width left after the splitter; for example, a 600-pixel
    ''' form with a 4-pixel splitter gives 298. Buttons are then placed leftward from the right
    ''' edges.
    ''' </summary>
    Private Sub SetPageLayout()
        pnlSort.Width = Me.Width
        pnlSortAvl.Width = (Me.Width - spltSort.Width) / 2

        btnCancel.Left = Me.Width - btnCancel.Width - 20
        btnOk.Left = btnCancel.Left - btnOk.Width - 6

        SetControlGradientEffect(pnlSortAvlTop, GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlAvlGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetControlGradientEffect(pnlAvlGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)

        SetControlGradientEffect(pnlSortSelTop, GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlSelGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetControlGradientEffect(pnlSelGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)

        ' Each toolbar control is placed to the left of the previous one, with gaps of 2 to 5
        ' pixels.
        btnSortDown.Left = pnlSortSelTop.Width - btnSortDown.Width - 5
        btnSortUp.Left = btnSortDown.Left - btnSortUp.Width - 2
        lblSortSep.Left = btnSortUp.Left - lblSortSep.Width - 2
        btnSortRemoveAll.Left = lblSortSep.Left - btnSortRemoveAll.Width - 2
        btnSortRemove.Left = btnSortRemoveAll.Left - btnSortRemove.Width - 5

        btnSortSelectAll.Left = pnlSortAvlTop.Width - btnSortSelectAll.Width - 5
        btnSortSelect.Left = btnSortSelectAll.Left - btnSortSelect.Width - 5


    End Sub
#End Region

#Region "Method - Load Images"
    ''' <summary>
    ''' Four images are loaded from files in the common image folder; the two arrows come from the
    ''' main form's shared image list.
    ''' </summary>
    Private Sub LoadImages()
        btnSortSelectAll.Image = Image.FromFile(gsFldrCommonImages & "select_all.png")
        btnSortSelect.Image = Image.FromFile(gsFldrCommonImages & "select_highlighted.png")
        btnSortRemove.Image = Image.FromFile(gsFldrCommonImages & "clear_highlighted.png")
        btnSortRemoveAll.Image = Image.FromFile(gsFldrCommonImages & "clear_all.png")

        btnSortDown.Image = goFrmMain.imgLst_16x16.Images(12)
        btnSortUp.Image = goFrmMain.imgLst_16x16.Images(11)

        'If RTL - rotate image to 180 (Mirror image)
        If gbRTL Then
            ' Only the four file-loaded images are flipped; the arrow images from the shared list
            ' are left as they are.
            btnSortSelectAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            btnSortSelect.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            btnSortRemove.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            btnSortRemoveAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
        End If

    End Sub
#End Region



    Private Sub frmDataSort_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Images loaded from files in LoadImages hold file handles until disposed.
        If btnSortSelectAll.Image IsNot Nothing Then btnSortSelectAll.Image.Dispose()
        If btnSortSelect.Image IsNot Nothing Then btnSortSelect.Image.Dispose()
        If btnSortRemove.Image IsNot Nothing Then btnSortRemove.Image.Dispose()
        If btnSortRemoveAll.Image IsNot Nothing Then btnSortRemoveAll.Image.Dispose()
    End Sub

#Region "Method - Apply Language Settings"
    ''' <summary>
    ''' Applies the font and the mirroring for the current language to the form, each panel, the
    ''' splitter and both lists.
    ''' </summary>
    Private Sub ApplyLanguageSettings()


        'Apply Font
        Common.CommonUtility.ApplyFont(Me)

        pnlSort.Mirrored = DILanguage.IsRTL
        pnlClose.Mirrored = DILanguage.IsRTL
        pnlSortAvl.Mirrored = DILanguage.IsRTL
        pnlSortAvlTop.Mirrored = DILanguage.IsRTL
        pnlSortSel.Mirrored = DILanguage.IsRTL
        pnlSortSelTop.Mirrored = DILanguage.IsRTL
        ' CInt(True) is -1 in VB, so Abs gives 1 (RightToLeft.Yes); False gives 0 (No).
        spltSort.RightToLeft = Math.Abs(CInt(DILanguage.IsRTL))
        lstSortAvl.Mirrored = DILanguage.IsRTL
        lstSortSel.Mirrored = DILanguage.IsRTL
        spltSort.Mirrored = DILanguage.IsRTL

        Me.Text = DILanguage.GetLanguageString("SORT")

        ' Reuses one tooltip instance and clears its old texts if this runs again.
        If oToolTip Is Nothing Then
            oToolTip = New ToolTip()
        Else
            oToolTip.RemoveAll()
        End If
        oToolTip.SetToolTip(btnOk, DILanguage.GetLanguageString("OK"))

        oToolTip.SetToolTip(btnSortDown, DILanguage.GetLanguageString("MOVEDOWN"))
        oToolTip.SetToolTip(btnSortUp, DILanguage.GetLanguageString("MOVEUP"))
        oToolTip.SetToolTip(btnSortRemove, DILanguage.GetLanguageString("REMOVEHIGHLIGHTED"))
        oToolTip.SetToolTip(btnSortRemoveAll, DILanguage.GetLanguageString("REMOVEALL"))



        oToolTip.SetToolTip(btnSortSelect, DILanguage.GetLanguageString("SELECTHIGHLIGHTED"))
        oToolTip.SetToolTip(btnSortSelectAll, DILanguage.GetLanguageString("SELECTALL"))

        oToolTip.SetToolTip(btnCancel, DILanguage.GetLanguageString("CANCEL"))
    End Sub
#End Region

#Region "Sort Manipulation"
    ''' <summary>
    ''' p_SelectedList picks the target list. p_Loading skips the duplicate check, and SubItems(1)
    ''' holds the sort order that UpdateSortString and the toggle read.
    ''' </summary>
    Private Sub AddSort(ByVal p_SelectedList As Boolean, ByVal columnName As String, ByVal languageCaption As String, ByVal p_Loading As Boolean, Optional ByVal sortOrder As String = "ASC")
        Dim doAddition As Boolean = True

        Dim lstItem As ListViewItem
        ' A VB array bound gives Count + 1 slots, so one slot stays Nothing and the array exists
        ' even when the list is empty.
        Dim colSelTags(lstSortSel.Items.Count) As String
        Dim iCount As Integer

        For iCount = 0 To lstSortSel.Items.Count - 1
            colSelTags(iCount) = lstSortSel.Items(iCount).Tag.ToString
        Next

        'Check if already added
        If p_SelectedList = True AndAlso p_Loading = False Then
            If Array.IndexOf(colSelTags, columnName) > -1 Then
                doAddition = False
            End If
        End If

        'Add if required
        If doAddition Then

            lstItem = New ListViewItem
            lstItem.Tag = columnName
            lstItem.Text = languageCaption
            lstItem.SubItems.Add(sortOrder)

            If p_SelectedList Then
                '27Oct09: U0048-DATA_OUTPUT-d  Sort type not highlighted in sort window
                lstItem.ImageIndex = IIf(sortOrder = "ASC", Icons_16x16.IMG_IDX_SORT_ASC, Icons_16x16.IMG_IDX_SORT_DESC)

                lstSortSel.Items.Add(lstItem)
            Else
                ' Available items always use image 8, whatever their order text is.
                lstItem.ImageIndex = 8
                lstSortAvl.Items.Add(lstItem)
            End If

            lstItem = Nothing
        End If

        doAddition = False
        lstItem = Nothing
        colSelTags = Nothing

    End Sub

    ''' <summary>
    ''' Example: Area_Name ASC then Data_Value DESC gives "Area_Name ASC,DataType DESC,NumericData
    ''' DESC,TextualData DESC". The Data_Value match ignores case.
    ''' </summary>
    Private Sub UpdateSortString()
        msSort = ""
        For Each lstItem As ListViewItem In lstSortSel.Items
            If msSort.Length > 0 Then msSort += ","

            If String.Compare(lstItem.Tag.ToString, "Data_Value", True) = 0 Then
                '27Oct09: U0037-DATA_OUTPUT-d  Changes to recent work
                msSort = msSort & ("DataType " & lstItem.SubItems(1).Text) & ","
                msSort = msSort & ("NumericData " & lstItem.SubItems(1).Text) & ","
                msSort = msSort & ("TextualData " & lstItem.SubItems(1).Text)
            Else
                msSort += lstItem.Tag.ToString & " " & lstItem.SubItems(1).Text
            End If
        Next
    End Sub

    ''' <summary>
    ''' Header labels show the item count, or an empty value when a list has no items.
    ''' </summary>
    Private Sub ShowSortCount()

        Dim xmlDocLanguage As System.Xml.XmlDocument = GetLanguageFile()

        If lstSortAvl.Items.Count > 0 Then
            SetLabelPanel(lblSortAvlHeader, "AVAILABLE", lstSortAvl.Items.Count)
        Else
            SetLabelPanel(lblSortAvlHeader, "AVAILABLE", "")
        End If

        If lstSortSel.Items.Count > 0 Then
            SetLabelPanel(lblSortSelHeader, "SELECTED", lstSortSel.Items.Count)
        Else
            SetLabelPanel(lblSortSelHeader, "SELECTED", "")
        End If

        xmlDocLanguage = Nothing

    End Sub

    ''' <summary>
    ''' Handles double-click and the select button; the Enter key calls this with Nothing arguments.
    ''' Items already in the selected list are skipped by AddSort.
    ''' </summary>
    Private Sub lstSortAvl_SelectItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSortAvl.DoubleClick, btnSortSelect.Click
        Dim lstItem As ListViewItem
        For Each lstItem In lstSortAvl.SelectedItems
            AddSort(True, lstItem.Tag.ToString, lstItem.Text, False, lstItem.SubItems(1).Text)
        Next

        UpdateSortString()
        ShowSortCount()
        lstItem = Nothing
    End Sub

    ''' <summary>
    ''' Repeating Select All adds only columns not already selected, because AddSort rejects
    ''' duplicates.
    ''' </summary>
    Private Sub lstsortAvl_SelectAll(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSortSelectAll.Click
        Dim lstItem As ListViewItem
        For Each lstItem In lstSortAvl.Items
            AddSort(True, lstItem.Tag.ToString, lstItem.Text, False, lstItem.SubItems(1).Text)
        Next

        UpdateSortString()
        ShowSortCount()
        lstItem = Nothing
    End Sub

    Private Sub lstsortSel_RemoveItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSortSel.DoubleClick, btnSortRemove.Click
        Dim lstItem As ListViewItem
        Dim objCoord As Point = Cursor.Position
        ' A double-click counts only when the cursor is inside the selected list. Enter, Delete
        ' and the remove button do not depend on where the mouse is.
        If sender Is lstSortSel AndAlso Not lstSortSel.ClientRectangle.Contains(lstSortSel.PointToClient(objCoord)) Then
            Exit Sub
        End If

        ' Removed entries stay in the available list, which never shrinks, so they can be selected
        ' again.
        For Each lstItem In lstSortSel.SelectedItems
            lstItem.Remove()
        Next
        lstItem = Nothing

        UpdateSortString()
        ShowSortCount()
    End Sub


    ''' <summary>
    ''' Emptying msSort directly matches what UpdateSortString would produce for an empty list.
    ''' </summary>
    Private Sub lstsortSel_RemoveAll(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSortRemoveAll.Click
        lstSortSel.Items.Clear()
        msSort = ""
        ShowSortCount()
    End Sub


#End Region


    ''' <summary>
    ''' The target list is identified by its lowercase Name. Enter on the available list adds items;
    ''' Enter or Delete on the selected list removes them; Ctrl+A selects every item in either list.
    ''' Counts are refreshed after any key.
    ''' </summary>
    Private Sub Keyboard_Shortcuts_sort(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstSortAvl.KeyUp, lstSortSel.KeyUp

        Dim iIndex As Integer
        Dim lstView As ListView
        Select Case e.KeyCode
            Case Keys.Enter
                If CType(sender, ListView).Name.ToLower = "lstsortavl" Then
                    lstSortAvl_SelectItems(Nothing, Nothing)
                End If
                If CType(sender, ListView).Name.ToLower = "lstsortsel" Then
                    lstsortSel_RemoveItems(Nothing, Nothing)
                End If
            Case Keys.Delete
                If CType(sender, ListView).Name.ToLower = "lstsortsel" Then
                    lstsortSel_RemoveItems(Nothing, Nothing)
                End If
            Case Keys.A 'If CONTROL+A Pressed
                If e.Control Then
                    lstView = CType(sender, ListView)
                    For iIndex = 0 To lstView.Items.Count - 1
                        lstView.Items(iIndex).Selected = True
                    Next
                End If
        End Select

        ShowSortCount()
    End Sub

    ''' <summary>
    ''' A click within 16 pixels of the item's left edge, the icon area, toggles the order. Icon 10
    ''' becomes ASC with icon 9; any other icon becomes DESC with icon 10. With no selected item,
    ''' SelectedItems(0) throws and the empty Catch ignores it.
    ''' </summary>
    Private Sub lstSortSel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstSortSel.MouseUp
        Try

            'If user clicks near 'ASC', 'DESC'
            If e.X <= lstSortSel.SelectedItems(0).Bounds.X + 16 Then
                'Toggle ASC/DESC
                If lstSortSel.SelectedItems(0).ImageIndex = 10 Then
                    lstSortSel.SelectedItems(0).ImageIndex = 9
                    lstSortSel.SelectedItems(0).SubItems(1).Text = "ASC"
                Else
                    lstSortSel.SelectedItems(0).ImageIndex = 10
                    lstSortSel.SelectedItems(0).SubItems(1).Text = "DESC"
                End If
                UpdateSortString()
            End If
        Catch objException As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A clone is inserted one row above and selected, which pushes the original down one row,
    ''' where it is then removed. For example, an item at 2 gets its clone at 1, and the original,
    ''' now at 3, is removed. The top item does not move.
    ''' </summary>
    Private Sub btnSortUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSortUp.Click
        Dim iIndex As Integer
        Dim iNewIndex As Integer
        Dim lstItem As ListViewItem

        For Each lstItem In lstSortSel.SelectedItems
            iIndex = lstSortSel.Items.IndexOf(lstItem)
            If iIndex > 0 Then
                lstSortSel.Items.Insert(iIndex - 1, CType(lstSortSel.Items(iIndex).Clone, ListViewItem)).Selected = True
                lstSortSel.Items.RemoveAt(iIndex + 1)
            End If
        Next
        UpdateSortString()
        lstItem = Nothing
        iIndex = Nothing
        iNewIndex = Nothing
    End Sub

    ''' <summary>
    ''' The clone goes in below the next row and is selected, then the original is removed. For
    ''' example, in four rows, an item at 1 gets its clone inserted at 3, and after the removal the
    ''' clone ends at 2. The last row does not move.
    ''' </summary>
    Private Sub btnSortDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSortDown.Click
        Dim iIndex As Integer
        Dim iNewIndex As Integer
        Dim lstItem As ListViewItem

        ' A snapshot array is used because the loop inserts and removes items, which changes
        ' SelectedItems.
        Dim aSelItems(lstSortSel.SelectedItems.Count - 1) As ListViewItem
        lstSortSel.SelectedItems.CopyTo(aSelItems, 0)
        ' Processed bottom-up, so moving one item never undoes the move of the item below it.
        Array.Reverse(aSelItems)
        For Each lstItem In aSelItems
            iIndex = lstSortSel.Items.IndexOf(lstItem)
            If iIndex < lstSortSel.Items.Count - 1 Then
                lstSortSel.Items.Insert(iIndex + 2, CType(lstSortSel.Items(iIndex).Clone, ListViewItem)).Selected = True
                lstSortSel.Items.RemoveAt(iIndex)
            End If
        Next
        UpdateSortString()
        lstItem = Nothing
        iIndex = Nothing
        iNewIndex = Nothing
    End Sub

    ''' <summary>
    ''' Layout is suspended so the repositioning in SetPageLayout is applied in one pass.
    ''' </summary>
    Private Sub frmDataSort_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.SuspendLayout()
        SetPageLayout()
        Me.ResumeLayout()
    End Sub

    Private Sub SpltTree_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles spltSort.Paint
        SetControlGradientEffect(sender, GRAD_EffectFor.BARS, e)
    End Sub

#Region "Button Click Event"
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' The preference and ChangeRequired change only when the new string differs from the saved
        ' one.
        If msSort <> goUserPreference.DataView.SortFields Then
            goUserPreference.DataView.SortFields = msSort
            mbChangeRequired = True
        End If
        Me.Close()
    End Sub

#End Region

#Region "Drag and Drop Events"
    Private Sub lstsortSel_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstSortSel.DragDrop
        Dim lstAvlItem As System.Windows.Forms.ListViewItem
        Dim lstSelItem As System.Windows.Forms.ListView.SelectedListViewItemCollection

        ' The drag source passes the available list's SelectedItems collection; any other payload
        ' fails the cast and the drop is ignored.
        lstSelItem = TryCast(e.Data.GetData(e.Data.GetFormats()(0), True), System.Windows.Forms.ListView.SelectedListViewItemCollection)
        If lstSelItem Is Nothing Then Exit Sub
        For Each lstAvlItem In lstSelItem
            AddSort(True, lstAvlItem.Tag.ToString, lstAvlItem.Text, False, lstAvlItem.SubItems(1).Text)
        Next
        UpdateSortString()
        ShowSortCount()
        lstSelItem = Nothing
        lstAvlItem = Nothing
    End Sub
    ''' <summary>
    ''' Text data gets Copy when only the left mouse button is held (KeyState 1) and Move otherwise;
    ''' any other data allows all effects.
    ''' </summary>
    Private Sub lstsortSel_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstSortSel.DragEnter
        If e.Data.GetDataPresent(DataFormats.Text) Then
            If e.KeyState = 1 Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        Else
            e.Effect = DragDropEffects.All
        End If
    End Sub

    ''' <summary>
    ''' The dragged object is the live selection collection of the available list, which
    ''' lstsortSel_DragDrop reads back.
    ''' </summary>
    Private Sub lstsortAvl_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lstSortAvl.ItemDrag
        lstSortAvl.DoDragDrop(lstSortAvl.SelectedItems, DragDropEffects.All)
    End Sub

#End Region
End Class 'frmDataSort
