' Lets the user pick map layers and adds them to a shared map, or swaps one base layer for a new
' one. Spatial layers come from a database query per area level, and shape files come from disk.
' Load builds one tab per area level and fills the available list for the first tab. The user
' copies items into the selected list, and AddLayer applies them, clears the selection and redraws
' the map into the caller's picture box. Each selected item's Tag marks its source: an empty
' string for database layers, a folder path for browsed files. BaseLayer must be set before the
' form loads, because Load and ApplyLanguageSettings read mbBaseLayer.
#Region " Option Statements "

Option Explicit On

#End Region

#Region " Imports "

Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.UC.DI_UCMessageBoxControl

#End Region

Public Class frmMapAddLayer
    Inherits UC.DI_UCRTLControl.RTLForm

#Region " Global Variables "

    Private moMap As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map
    Private moPic As PictureBox
    ''' <summary>
    ''' Copy of the caller's bPaint flag; AddLayer sets it True only for the duration of
    ''' moPic.Refresh.
    ''' </summary>
    Private mbPaint As Boolean
    ''' <summary>
    ''' Applied as LabelVisible to every layer added outside base-layer mode.
    ''' </summary>
    Private mbLabel As Boolean
    ''' <summary>
    ''' Switches the form between replacing one base layer (single selection) and adding any number
    ''' of layers.
    ''' </summary>
    Private mbBaseLayer As Boolean = False

#End Region

#Region " Constructors "
    Public Sub New(ByVal oMap As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map, ByVal oPic As PictureBox, ByRef bPaint As Boolean, Optional ByVal bLabel As Boolean = False)
        moMap = oMap
        moPic = oPic
        mbPaint = bPaint
        mbLabel = bLabel
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Mirrored = [Global].gbRTL
        Me.pnlBaseLayer.Mirrored = [Global].gbRTL
        Me.pnlLayerList.Mirrored = [Global].gbRTL
        Me.tcAreaLevel.Mirrored = [Global].gbRTL
        Me.lvMapFile.Mirrored = [Global].gbRTL
        Me.lvSelected.Mirrored = [Global].gbRTL
        ' CInt(True) is -1 in VB, so Abs turns True into 1 (RightToLeft.Yes) and False into 0
        ' (RightToLeft.No).
        Dim IsRTL As Integer = Math.Abs(CInt([Global].gbRTL))
        Me.cboBaseLayer.RightToLeft = CType(IsRTL, System.Windows.Forms.RightToLeft)

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Setting False hides the 52-pixel base panel and gives that height to the layer list. Setting
    ''' True shows the panel and disables select-all, since only one layer can replace the base.
    ''' </summary>
    Public Property BaseLayer() As Boolean
        Get
            Return mbBaseLayer
        End Get
        Set(ByVal Value As Boolean)
            mbBaseLayer = Value
            If mbBaseLayer = False Then
                pnlBaseLayer.Height = 0
                pnlLayerList.Top = 0
                pnlLayerList.Height = pnlLayerList.Height + 52
            Else
                pnlBaseLayer.Height = 52
                picSelectAll.Enabled = False
            End If
        End Set
    End Property

#End Region

#Region " Form Events "

    Private Sub frmMapAddLayer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oLangDoc As System.Xml.XmlDocument = [Global].GetLanguageFile

        ' load base layer list
        If mbBaseLayer = True Then
            SetBaseLayer()
            ' Preselects the first layer so cboBaseLayer.Text, which AddLayer passes to
            ' ReplaceBaseLayer, names a layer.
            If cboBaseLayer.Items.Count > 0 Then cboBaseLayer.SelectedIndex = 0
            lvMapFile.MultiSelect = False
        End If

        ' Add tabs to area level tab control
        tcAreaLevel.Controls.Clear()
        Dim oDV As DataView = moMap.GetAreaLevels(True)
        For Index As Integer = 0 To oDV.Count - 1
            Dim oTP As TabPage = New TabPage
            oTP.Text = oDV(Index).Item("Area_Level_Name").ToString
            ' The tab's Tag keeps the area level, which is later read back with CInt to query that
            ' level's layers.
            oTP.Tag = oDV(Index).Item("Area_Level")
            tcAreaLevel.Controls.Add(oTP)
        Next Index

        ' load spacial list
        If tcAreaLevel.TabCount > 0 Then SetSpatialList(CInt(tcAreaLevel.TabPages(0).Tag))
        ' Counts are refreshed after the list is filled so the labels match the first tab's
        ' layers.
        SetAvailableCount()
        SetSelectedCount()
        ApplyLanguageSettings()
        picSelectHighlighted.Image = Image.FromFile(gsFldrCommonImages & "select_highlighted.png")
        picSelectAll.Image = Image.FromFile(gsFldrCommonImages & "select_all.png")
        picRemoveHighlighted.Image = Image.FromFile(gsFldrCommonImages & "clear_highlighted.png")
        picRemoveAll.Image = Image.FromFile(gsFldrCommonImages & "clear_all.png")

        oLangDoc = Nothing
    End Sub

#End Region

#Region " List Box Methods "

    ''' <summary>
    ''' Lists layer IDs, so cboBaseLayer.Text is an ID. Only Polygon, Point and Line layers are
    ''' offered, so layers that AddLayer has switched to a 3d type don't appear.
    ''' </summary>
    Private Sub SetBaseLayer()
        ' load layer to base layer list 
        cboBaseLayer.Items.Clear()
        For Each oLayer As Layer In moMap.Layers
            Select Case oLayer.LayerType
                Case ShapeType.Polygon, ShapeType.Point, ShapeType.Line
                    cboBaseLayer.Items.Add(oLayer.ID)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' With no items, the label gets an empty string rather than showing 0.
    ''' </summary>
    Private Sub SetAvailableCount()
        If lvMapFile.Items.Count > 0 Then
            SetLabelPanel(Me.lpnlAvailable, "AVAILABLE", CStr(lvMapFile.Items.Count))
        Else
            SetLabelPanel(Me.lpnlAvailable, "AVAILABLE", "")
        End If
    End Sub

    Private Sub SetSelectedCount()
        If lvSelected.Items.Count > 0 Then
            SetLabelPanel(Me.lpnlSelected, "SELECTED", CStr(lvSelected.Items.Count))
        Else
            SetLabelPanel(Me.lpnlSelected, "SELECTED", "")
        End If
    End Sub

    Private Sub tcAreaLevel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tcAreaLevel.SelectedIndexChanged
        If tcAreaLevel.SelectedIndex > -1 Then
            Me.Cursor = Cursors.WaitCursor
            SetSpatialList(CInt(tcAreaLevel.TabPages(tcAreaLevel.SelectedIndex).Tag))
            SetAvailableCount()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Runs a light field query for the given area level and turns each row into an item. Icon 0 is
    ''' point or label, 1 is line and 2 is polygon; any other type keeps the default icon.
    ''' </summary>
    Private Sub SetSpatialList(ByVal iAreaLevel As Integer)
        lvMapFile.Items.Clear()

        Dim sSQL As String = moMap.DIQueries.Area.GetAreaMapLayer(GaltaRio.Lib.DI_LibDAL.Queries.Area.Select.MapFilterFieldType.Area_Level, CStr(iAreaLevel), GaltaRio.Lib.DI_LibDAL.Queries.FieldSelection.Light)
        Dim oDV As DataView = moMap.DIConnection.ExecuteDataTable(sSQL).DefaultView
        For Each oRow As DataRowView In oDV
            Dim lvItem As New ListViewItem(oRow("Layer_Name").ToString)
            Select Case CInt(oRow("Layer_Type"))
                Case ShapeType.Point, ShapeType.Label
                    lvItem.ImageIndex = 0
                Case ShapeType.Polygon, ShapeType.PolygonFeature
                    lvItem.ImageIndex = 2
                Case ShapeType.Line, ShapeType.LineFeature
                    lvItem.ImageIndex = 1
            End Select
            ' An empty Tag tells AddLayer that this layer must be extracted from the database
            ' rather than read from a folder.
            lvItem.Tag = ""
            lvItem.SubItems.Add(Format(oRow("Start_Date"), "yyyy-MM-dd"))
            lvItem.SubItems.Add(Format(oRow("End_Date"), "yyyy-MM-dd"))
            lvMapFile.Items.Add(lvItem)
        Next
    End Sub

    Private Sub lvMapFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvMapFile.DoubleClick
        AddListViewItem()
    End Sub

    Private Sub picSelectHighlighted_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSelectHighlighted.Click
        AddListViewItem()
    End Sub

    ''' <summary>
    ''' Clears the selection first, so no duplicate check is needed when every available item is
    ''' copied.
    ''' </summary>
    Private Sub picSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSelectAll.Click
        lvSelected.Items.Clear()
        For Each lvItemA As ListViewItem In lvMapFile.Items
            lvSelected.Items.Add(lvItemA.Clone())
        Next
        SetSelectedCount()
    End Sub

    ''' <summary>
    ''' In base-layer mode the list is cleared so it holds only the newly chosen layer. Names are
    ''' compared case-insensitively, so "Roads" is skipped when "ROADS" is already selected. A clone
    ''' is added because a ListViewItem can belong to only one ListView.
    ''' </summary>
    Private Sub AddListViewItem()
        If mbBaseLayer Then
            lvSelected.Items.Clear()
        End If
        For Each lvItemA As ListViewItem In lvMapFile.SelectedItems
            Dim bAdd As Boolean = True
            For Each lvItemB As ListViewItem In lvSelected.Items
                If lvItemA.Text.ToUpper = lvItemB.Text.ToUpper Then bAdd = False
            Next
            If bAdd Then
                lvSelected.Items.Add(lvItemA.Clone())
            End If
        Next
        SetSelectedCount()
    End Sub

    Private Sub lvSelected_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSelected.DoubleClick
        RemoveListViewItem()
    End Sub

    Private Sub picRemoveHighlighted_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picRemoveHighlighted.Click
        RemoveListViewItem()
    End Sub

    Private Sub picRemoveAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picRemoveAll.Click
        lvSelected.Items.Clear()
        SetSelectedCount()
    End Sub

    Private Sub RemoveListViewItem()
        For Each lvItem As ListViewItem In lvSelected.SelectedItems
            lvItem.Remove()
        Next
        SetSelectedCount()
    End Sub

#End Region

#Region " Button Methods "

    ''' <summary>
    ''' In base-layer mode the previous choice is dropped before browsing. The dialog opens at the
    ''' last used shape folder, or at gsFldrMap the first time.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim sFolder As String = String.Empty

        If mbBaseLayer Then
            lvSelected.Items.Clear()
        End If
        With FileDlg
            .Multiselect = True
            .Filter = "Shape Files (*.shp)|*.shp"
            If String.IsNullOrEmpty(gsLastSavedShapeFileLocation) Then
                sFolder = gsFldrMap
            Else
                sFolder = gsLastSavedShapeFileLocation
            End If
            .InitialDirectory = sFolder
            If .ShowDialog <> System.Windows.Forms.DialogResult.Cancel Then
                ' If any chosen file's name matches an already selected item, none of the chosen
                ' files is added.
                For Each lvItemA As ListViewItem In lvSelected.Items
                    For Each sFile As String In .FileNames
                        If lvItemA.Text.ToUpper = IO.Path.GetFileNameWithoutExtension(sFile).ToUpper Then
                            MessageBoxControl.ShowMsg(DIMessage.MapAlreadyExists, Msg_IconType.Information, Msg_ButtonType.OK)
                            Exit Sub
                        End If
                    Next
                Next
                Dim oShapeInfo As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ShapeInfo
                Dim oSR As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ShapeFileReader
                oSR = New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ShapeFileReader
                For Each sFile As String In .FileNames
                    Dim lvItem As New ListViewItem
                    lvItem.Text = IO.Path.GetFileNameWithoutExtension(sFile)
                    ' A non-empty Tag holding the file's folder marks the item as a disk shape
                    ' file for AddLayer.
                    lvItem.Tag = IO.Path.GetDirectoryName(sFile)
                    'get shape information
                    oShapeInfo = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ShapeFileReader.GetShapeInfoEx(CStr(lvItem.Tag), lvItem.Text)
                    Select Case oShapeInfo.ShapeType
                        Case ShapeType.Point : lvItem.ImageIndex = 0
                        Case ShapeType.Line : lvItem.ImageIndex = 1
                        Case ShapeType.Polygon : lvItem.ImageIndex = 2
                    End Select
                    lvSelected.Items.Add(lvItem)
                Next
                oShapeInfo = Nothing
                oSR = Nothing
                SetSelectedCount()
                ' Only the first file's folder is remembered; all files from one dialog share a
                ' folder.
                gsLastSavedShapeFileLocation = IO.Path.GetDirectoryName(.FileName)
            End If
        End With
    End Sub

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        AddLayer()
    End Sub

    ''' <summary>
    ''' OK applies the selection and closes, Apply applies and stays open, and Cancel discards the
    ''' selection.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        AddLayer()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        lvSelected.Items.Clear()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Does nothing on an empty selection. If any selected name equals an existing layer ID,
    ''' ignoring case, it adds nothing, highlights that item and returns.
    ''' </summary>
    Private Sub AddLayer()
        If lvSelected.Items.Count = 0 Then
            Exit Sub
        End If
        For Each oLayer As Layer In moMap.Layers
            For i As Integer = 0 To lvSelected.Items.Count - 1
                Dim lvItem As ListViewItem = lvSelected.Items(i)
                If oLayer.ID.ToUpper = lvItem.Text.ToUpper Then
                    MessageBoxControl.ShowMsg(DIMessage.MapAlreadyExists, Msg_IconType.Information, Msg_ButtonType.OK)

                    lvItem.Selected = True
                    Exit Sub
                End If
            Next
        Next

        If mbBaseLayer Then
            ' The index is saved because SetBaseLayer refills the combo, which loses the
            ' selection; it is restored afterwards.
            Dim iIndex As Integer = cboBaseLayer.SelectedIndex
            ' Only the first selected item is used in base-layer mode.
            Dim lvItem As ListViewItem = lvSelected.Items(0)

            If lvItem.Tag = "" Then
                moMap.ReplaceBaseLayer(SourceType.Spatial, cboBaseLayer.Text, lvItem.Text)
            Else
                moMap.ReplaceBaseLayer(SourceType.File, cboBaseLayer.Text, lvItem.Text, CStr(lvItem.Tag))
            End If
            SetBaseLayer()
            cboBaseLayer.SelectedIndex = iIndex
        Else
            For Each lvItem As ListViewItem In lvSelected.Items
                Dim oLayer As Layer
                If lvItem.Tag = "" Then
                    ' A database layer is first written out as a shape file in the spatial map
                    ' folder and then loaded from there.
                    moMap.ExtractShapeFile(lvItem.Text, [Global].GetSpatialMapFolder(moMap.DIConnection))
                    oLayer = moMap.Layers.AddSpatialLayer([Global].GetSpatialMapFolder(moMap.DIConnection), lvItem.Text)
                Else
                    oLayer = moMap.Layers.AddShapeFile(CStr(lvItem.Tag), lvItem.Text)
                End If
                ' A failed layer shows an error, but the loop goes on with the remaining items.
                If IsNothing(oLayer) = True Then
                    MessageBoxControl.ShowMsg(DIMessage.ErrorMessage, Msg_IconType.Error, Msg_ButtonType.OK)
                Else
                    ' Plain polygon, point and line layers are switched to their 3d types; other
                    ' types are left as they are.
                    Select Case oLayer.LayerType
                        Case ShapeType.Polygon : oLayer.LayerType = ShapeType.Polygon3d
                        Case ShapeType.Point : oLayer.LayerType = ShapeType.Point3d
                        Case ShapeType.Line : oLayer.LayerType = ShapeType.Line3d
                    End Select
                    oLayer.BorderColor = Color.Black
                    oLayer.LabelVisible = mbLabel
                    oLayer.MarkerSize = 6
                End If
            Next
        End If
        ' After adding, the selection is emptied, the map is zoomed to its full extent and the
        ' picture box is cleared. It is refreshed with mbPaint True, and then the new image is
        ' drawn.
        lvSelected.Items.Clear()
        moMap.SetFullExtent()
        moPic.Image = Nothing
        mbPaint = True
        moPic.Refresh()
        mbPaint = False
        SetMapImage()
    End Sub

#End Region

#Region " Language Settings "

    ''' <summary>
    ''' Both list views get the same three 150-pixel columns with localized headers. Multi-select is
    ''' turned off in base-layer mode so only one layer can be picked.
    ''' </summary>
    Private Sub ApplyLanguageSettings()
        Dim oLangDoc As System.Xml.XmlDocument = [Global].GetLanguageFile()

        With lvMapFile
            .View = View.Details
            .FullRowSelect = True
            .MultiSelect = Not mbBaseLayer
            .SmallImageList = ilLayerType
            .Columns.Clear()
            .Columns.Add(GetLngStringValue(oLangDoc, "LAYERNAME"), 150, HorizontalAlignment.Left)
            .Columns.Add(GetLngStringValue(oLangDoc, "STARTDATE"), 150, HorizontalAlignment.Left)
            .Columns.Add(GetLngStringValue(oLangDoc, "ENDDATE"), 150, HorizontalAlignment.Left)
        End With

        With lvSelected
            .View = View.Details
            .FullRowSelect = True
            .MultiSelect = Not mbBaseLayer
            .SmallImageList = ilLayerType
            .Columns.Clear()
            .Columns.Add(GetLngStringValue(oLangDoc, "LAYERNAME"), 150, HorizontalAlignment.Left)
            .Columns.Add(GetLngStringValue(oLangDoc, "STARTDATE"), 150, HorizontalAlignment.Left)
            .Columns.Add(GetLngStringValue(oLangDoc, "ENDDATE"), 150, HorizontalAlignment.Left)
        End With

        Dim oTT As New ToolTip
        With oTT
            .SetToolTip(Me.picSelectHighlighted, GetLngStringValue(oLangDoc, "SELECTHIGHLIGHTED"))
            .SetToolTip(Me.picSelectAll, GetLngStringValue(oLangDoc, "SELECTALL"))
            .SetToolTip(Me.picRemoveHighlighted, GetLngStringValue(oLangDoc, "REMOVEHIGHLIGHTED"))
            .SetToolTip(Me.picRemoveAll, GetLngStringValue(oLangDoc, "REMOVEALL"))

            .SetToolTip(Me.btnBrowse, GetLngStringValue(oLangDoc, "BROWSE"))
            .SetToolTip(Me.btnApply, GetLngStringValue(oLangDoc, "APPLY"))
            .SetToolTip(Me.btnOk, GetLngStringValue(oLangDoc, "OK"))
            .SetToolTip(Me.btnCancel, GetLngStringValue(oLangDoc, "CANCEL"))
        End With
        If mbBaseLayer Then
            Me.Text = GetLngStringValue(oLangDoc, "CHANGEBASELAYER")
        Else
            Me.Text = GetLngStringValue(oLangDoc, "ADDLAYER")
        End If
        ' The base-layer label text is set in both modes; its panel is only visible when BaseLayer
        ' is True.
        Me.lblBaseLayer.Text = GetLngStringValue(oLangDoc, "CHANGEBASELAYER")
        oTT = Nothing

        oLangDoc = Nothing
        GaltaRio.UC.Common.CommonUtility.ApplyFont(Me)
    End Sub

#End Region

#Region " Map Image Methods "

    ''' <summary>
    ''' Draws the map into a bitmap the size of the picture box, saves it as PNG into a memory
    ''' stream and loads the displayed image from that stream. The shown image is therefore separate
    ''' from bm, which can be disposed. The stream is left open, as Image.FromStream needs it for
    ''' the image's lifetime.
    ''' </summary>
    Private Sub SetMapImage()
        Dim oMS As New System.IO.MemoryStream
        Dim bm As Bitmap = New Bitmap(moPic.Width, moPic.Height)
        Dim oG As Graphics = System.Drawing.Graphics.FromImage(bm)
        moMap.DrawMap("", oG)
        bm.Save(oMS, Imaging.ImageFormat.Png)
        moPic.Image = Image.FromStream(oMS)
        bm.Dispose()
        oG.Dispose()
        oMS = Nothing
    End Sub

#End Region

End Class
