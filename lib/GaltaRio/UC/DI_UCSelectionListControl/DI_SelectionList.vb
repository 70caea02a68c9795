Imports System.IO

Namespace GaltaRio.UC.DI_UCSelectionListControl

    ''' <summary>
    ''' Two lists of files of a folder: the available files (with the extension, less the names of
    ''' the file filter) and the selected ones; double-clicks and the buttons move files across.
    ''' </summary>
    Public Class DI_SelectionList
        Inherits UserControl

        ''' <summary>
        ''' Chooses what dimet_SetCaptions changes: one of three labels or one of the four buttons'
        ''' tooltips.
        ''' </summary>
        Public Enum DI5_SelListCaptionFor
            enuAvailable
            enuSelected
            enuLastFiles
            enuRemoveAll
            enuRemoveHighlighted
            enuSelectAll
            enuSelectHighlighted
        End Enum

        ''' <summary>A file was moved into the selected list (by a double-click or the buttons).</summary>
        Public Event DoubleClickAVL()
        ''' <summary>A file was moved back out of the selected list (by a double-click or the buttons).</summary>
        Public Event DoubleClickSEL()

        Private ReadOnly lblAvailable As New Label
        Private ReadOnly lblSelected As New Label
        Private ReadOnly lblFiles As New Label
        Private WithEvents lstAvailable As New ListBox
        Private WithEvents lstSelected As New ListBox
        Private WithEvents btnSelectHighlighted As New Button
        Private WithEvents btnSelectAll As New Button
        Private WithEvents btnRemoveHighlighted As New Button
        Private WithEvents btnRemoveAll As New Button
        Private ReadOnly tlpLayout As New TableLayoutPanel
        ''' <summary>
        ''' Appended to "*" to form the file pattern, so ".xml" lists *.xml. An empty value lists
        ''' every file.
        ''' </summary>
        Private msExtension As String = String.Empty
        ''' <summary>
        ''' Entries are compared without extension or case. "Report.XML" therefore leaves out
        ''' report.xml and report.txt alike.
        ''' </summary>
        Private msFileFilter As String = String.Empty
        Private msAddress As String = String.Empty
        ''' <summary>
        ''' True lets the selected list grow. False keeps at most one file in it.
        ''' </summary>
        Private mbMultiSelect As Boolean = True
        ''' <summary>
        ''' Start and end colours of the background gradient. Both start white, which paints plain
        ''' white.
        ''' </summary>
        Private moColor1 As Color = Color.White
        Private moColor2 As Color = Color.White

        Public Sub New()
            tlpLayout.Dock = DockStyle.Fill
            ' Three columns: the available list, a 40-pixel button column and the selected list,
            ' with the two lists sharing the rest half and half. Row 0 is a 20-pixel strip for
            ' captions.
            tlpLayout.ColumnCount = 3
            tlpLayout.RowCount = 2
            tlpLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
            tlpLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 40))
            tlpLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
            tlpLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 20))
            tlpLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
            lblAvailable.Text = "Available"
            lblSelected.Text = "Selected"
            lstAvailable.Dock = DockStyle.Fill
            lstSelected.Dock = DockStyle.Fill
            Dim pnlButtons As New FlowLayoutPanel
            pnlButtons.Dock = DockStyle.Fill
            pnlButtons.FlowDirection = FlowDirection.TopDown
            btnSelectHighlighted.Text = ">"
            btnSelectAll.Text = ">>"
            btnRemoveHighlighted.Text = "<"
            btnRemoveAll.Text = "<<"
            For Each btn As Button In New Button() {btnSelectHighlighted, btnSelectAll, btnRemoveHighlighted, btnRemoveAll}
                ' The 30-pixel buttons fit inside the 40-pixel middle column.
                btn.Width = 30
                pnlButtons.Controls.Add(btn)
            Next
            tlpLayout.Controls.Add(lblAvailable, 0, 0)
            tlpLayout.Controls.Add(lblSelected, 2, 0)
            tlpLayout.Controls.Add(lstAvailable, 0, 1)
            tlpLayout.Controls.Add(pnlButtons, 1, 1)
            tlpLayout.Controls.Add(lstSelected, 2, 1)
            ' lblFiles is added last, so docking gives it the top edge first and the table fills
            ' the space below.
            lblFiles.Dock = DockStyle.Top
            Me.Controls.Add(tlpLayout)
            Me.Controls.Add(lblFiles)
        End Sub

#Region " Properties "

        ''' <summary>Extension of the files listed (".xml").</summary>
        Public Property diprop_Extension() As String
            Get
                Return msExtension
            End Get
            Set(ByVal value As String)
                ' Each of the three folder properties refills the lists at once, which also
                ' empties the selected list.
                msExtension = If(value, String.Empty)
                ' Setting address, extension and filter one after another reads the folder once
                ' per setter. Until all three are set, the list may show files the filter will
                ' later remove.
                FillAvailable()
            End Set
        End Property

        ''' <summary>Comma-separated names of files that are not listed.</summary>
        Public Property diprop_FileFilter() As String
            Get
                Return msFileFilter
            End Get
            Set(ByVal value As String)
                msFileFilter = If(value, String.Empty)
                FillAvailable()
            End Set
        End Property

        ''' <summary>The folder listed.</summary>
        Public Property diprop_Address() As String
            Get
                Return msAddress
            End Get
            Set(ByVal value As String)
                msAddress = If(value, String.Empty)
                FillAvailable()
            End Set
        End Property

        ''' <summary>Whether the selected list may hold more than one file.</summary>
        Public Property diprop_MultiSelect() As Boolean
            Get
                Return mbMultiSelect
            End Get
            Set(ByVal value As Boolean)
                mbMultiSelect = value
                ' Select-all is offered only when more than one file may be selected.
                btnSelectAll.Enabled = value
            End Set
        End Property

        Public Property diprop_RTL() As Boolean
            Get
                Return Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
            End Get
            Set(ByVal value As Boolean)
                ' This only sets the direction. The lists swap columns when SetListsLayout is
                ' called.
                Me.RightToLeft = If(value, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
            End Set
        End Property

        Public Property diprop_gradColor_1() As Color
            Get
                Return moColor1
            End Get
            Set(ByVal value As Color)
                moColor1 = value
                ' Repaints so OnPaintBackground draws the gradient with the new colour.
                Me.Invalidate()
            End Set
        End Property

        Public Property diprop_gradColor_2() As Color
            Get
                Return moColor2
            End Get
            Set(ByVal value As Color)
                moColor2 = value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>File names of the selected list, comma-separated; "" when it is empty.</summary>
        Public ReadOnly Property diprop_GetSelectedItems() As String
            Get
                ' Names come in list order. For example, selecting a.xml and then b.xml gives
                ' "a.xml,b.xml", and no selection gives "".
                Dim sNames As New List(Of String)
                For Each oItem As Object In lstSelected.Items
                    sNames.Add(CStr(oItem))
                Next
                Return String.Join(",", sNames.ToArray())
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Labels take the caption as their text. The four buttons show arrows, so for them the
        ''' caption becomes a tooltip.
        ''' </summary>
        Public Sub dimet_SetCaptions(ByVal captionFor As DI5_SelListCaptionFor, ByVal caption As String)
            Select Case captionFor
                Case DI5_SelListCaptionFor.enuAvailable : lblAvailable.Text = caption
                Case DI5_SelListCaptionFor.enuSelected : lblSelected.Text = caption
                Case DI5_SelListCaptionFor.enuLastFiles : lblFiles.Text = caption
                Case DI5_SelListCaptionFor.enuRemoveAll : SetToolTip(btnRemoveAll, caption)
                Case DI5_SelListCaptionFor.enuRemoveHighlighted : SetToolTip(btnRemoveHighlighted, caption)
                Case DI5_SelListCaptionFor.enuSelectAll : SetToolTip(btnSelectAll, caption)
                Case DI5_SelListCaptionFor.enuSelectHighlighted : SetToolTip(btnSelectHighlighted, caption)
            End Select
        End Sub

        ''' <summary>Lays the two lists out for the current direction and colours.</summary>
        Public Sub SetListsLayout()
            ' Right-to-left swaps the two lists and their captions between columns 0 and 2. The
            ' buttons stay in the middle column.
            Dim bRTL As Boolean = diprop_RTL
            tlpLayout.SetColumn(lstAvailable, If(bRTL, 2, 0))
            tlpLayout.SetColumn(lblAvailable, If(bRTL, 2, 0))
            tlpLayout.SetColumn(lstSelected, If(bRTL, 0, 2))
            tlpLayout.SetColumn(lblSelected, If(bRTL, 0, 2))
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            ' The whole client area is filled with the gradient helper instead of the default
            ' background.
            Common.CommonUtility.PaintGradient(e.Graphics, Me.ClientRectangle, moColor1, moColor2)
        End Sub

        ''' <summary>
        ''' One ToolTip instance serves all four buttons.
        ''' </summary>
        Private ReadOnly tipButtons As New ToolTip

        Private Sub SetToolTip(ByVal btn As Button, ByVal caption As String)
            tipButtons.SetToolTip(btn, caption)
        End Sub

        Private Sub FillAvailable()
            ' Both lists are cleared first, so any change of folder, extension or filter drops the
            ' current selection. An empty or missing folder leaves both lists empty.
            lstAvailable.Items.Clear()
            lstSelected.Items.Clear()
            If msAddress.Length = 0 OrElse Not Directory.Exists(msAddress) Then Exit Sub
            Dim oLeftOut As New List(Of String)
            ' Blank entries are skipped. Each name is trimmed, stripped of its extension and
            ' lower-cased; for example, " Base.XML " gives "base".
            For Each sName As String In msFileFilter.Split(","c)
                If sName.Trim().Length > 0 Then oLeftOut.Add(Path.GetFileNameWithoutExtension(sName.Trim()).ToLowerInvariant())
            Next
            ' GetFiles returns full paths, and only the file name is shown. For ".xml" the pattern
            ' passed is "*.xml".
            For Each sFile As String In Directory.GetFiles(msAddress, "*" & msExtension)
                ' Because names are compared without extension, a filtered name hides every
                ' matching file with that base name.
                If oLeftOut.Contains(Path.GetFileNameWithoutExtension(sFile).ToLowerInvariant()) Then Continue For
                lstAvailable.Items.Add(Path.GetFileName(sFile))
            Next
        End Sub

        Private Sub MoveToSelected(ByVal item As Object)
            If item Is Nothing Then Exit Sub
            ' In single-select mode the current choice goes back to the available list first.
            ' After this call the selected list holds exactly the new item.
            If Not mbMultiSelect Then
                For Each oOld As Object In lstSelected.Items
                    lstAvailable.Items.Add(oOld)
                Next
                lstSelected.Items.Clear()
            End If
            ' Files are unique within one folder, so each item appears only once across the two
            ' lists.
            lstAvailable.Items.Remove(item)
            lstSelected.Items.Add(item)
        End Sub

        Private Sub MoveToAvailable(ByVal item As Object)
            If item Is Nothing Then Exit Sub
            lstSelected.Items.Remove(item)
            ' Returned files are appended at the end, not put back at their old place.
            lstAvailable.Items.Add(item)
        End Sub

        Private Sub lstAvailable_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstAvailable.DoubleClick
            ' With nothing highlighted there is nothing to move, and no event is raised.
            If lstAvailable.SelectedItem Is Nothing Then Exit Sub
            MoveToSelected(lstAvailable.SelectedItem)
            ' The event comes after the move, so listeners reading diprop_GetSelectedItems see the
            ' updated list.
            RaiseEvent DoubleClickAVL()
        End Sub

        Private Sub lstSelected_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstSelected.DoubleClick
            If lstSelected.SelectedItem Is Nothing Then Exit Sub
            MoveToAvailable(lstSelected.SelectedItem)
            RaiseEvent DoubleClickSEL()
        End Sub

        Private Sub btnSelectHighlighted_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectHighlighted.Click
            If lstAvailable.SelectedItem Is Nothing Then Exit Sub
            MoveToSelected(lstAvailable.SelectedItem)
            RaiseEvent DoubleClickAVL()
        End Sub

        Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectAll.Click
            ' An empty list raises no event.
            If lstAvailable.Items.Count = 0 Then Exit Sub
            ' The items are copied first because MoveToSelected removes from lstAvailable during
            ' the loop. All files move, and one event is raised for the whole batch.
            For Each oItem As Object In New ArrayList(lstAvailable.Items)
                MoveToSelected(oItem)
            Next
            RaiseEvent DoubleClickAVL()
        End Sub

        Private Sub btnRemoveHighlighted_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveHighlighted.Click
            If lstSelected.SelectedItem Is Nothing Then Exit Sub
            MoveToAvailable(lstSelected.SelectedItem)
            RaiseEvent DoubleClickSEL()
        End Sub

        Private Sub btnRemoveAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveAll.Click
            ' An empty selected list raises no event.
            If lstSelected.Items.Count = 0 Then Exit Sub
            ' The items are copied first because MoveToAvailable removes from lstSelected during
            ' the loop. One event is raised for the batch.
            For Each oItem As Object In New ArrayList(lstSelected.Items)
                MoveToAvailable(oItem)
            Next
            RaiseEvent DoubleClickSEL()
        End Sub

    End Class

End Namespace
