' Lets the user pick a map symbol for a legend break (`Legend`) or a feature info object
' (`FeatureInfo`): either a character from a font, or an image file from a symbol folder. The Load
' handler reads the current symbol from the passed object and builds two tabs. `SetSymbolTab`
' fills a 16-column character grid and a one-row recent-fonts grid. `SetCustomTab` turns every
' file in `msSymbolFolder` into a 16-column image grid plus a one-row recent-images grid.
' Cell-enter and value-changed handlers refresh the preview labels, and `mbFormLoad` keeps them
' quiet while the grids are rebuilt. `btnOk_Click` writes the previewed symbol back into the
' object for whichever tab is showing and appends it to the recent lists in `goUserPreference`.
#Region " Option and Imports "

Option Explicit On

Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.Utility.DICommon
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports System.Windows.Forms
Imports System.Drawing
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.UC

#End Region

Public Class frmMapSymbol

#Region " Variables "

    ''' <summary>
    ''' Starts as the stock symbol folder. Load replaces it with `gsLastSavedCustomSymbolLocation`
    ''' when that is set. Every image path in the form is built as this folder plus "\" plus a bare
    ''' file name.
    ''' </summary>
    Dim msSymbolFolder As String = gsFldrStock & "Map\Symbol"
    ''' <summary>
    ''' Set to False while the grids or controls are filled from code, so the cell-enter and
    ''' value-changed handlers fired by those changes do not rebuild the previews. It is True once
    ''' Load has finished both tabs.
    ''' </summary>
    Dim mbFormLoad As Boolean

    Dim moLegend As Legend
    Dim moFeatureInfo As FeatureInfo
    Dim meObjType As ObjectType
    ''' <summary>
    ''' Filler image that `SetCustomTab` puts into image-grid cells with no file, and into cells
    ''' whose file failed to load.
    ''' </summary>
    Dim moIcon As Image

#End Region

#Region " Constructors "

    ''' <summary>
    ''' `ObjType` decides which of `moLegend` or `moFeatureInfo` receives `Obj`, and the other stays
    ''' Nothing. Every later branch tests `meObjType` before touching either field. `btnOk_Click`
    ''' writes the chosen symbol into the object stored here.
    ''' </summary>
    Public Sub New(ByRef Obj As Object, ByVal ObjType As ObjectType)
        meObjType = ObjType
        ' Validate Object Type
        If ObjType = ObjectType.BreakLegend Then
            moLegend = CType(Obj, Legend)
        ElseIf ObjType = ObjectType.FeatureInfo Then
            moFeatureInfo = CType(Obj, FeatureInfo)
        End If

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Mirrored = gbRTL
        tcSymbol.Mirrored = gbRTL
        pnlCustom.Mirrored = gbRTL
        pnlSymbol.Mirrored = gbRTL
        ' Converting True to Integer gives -1 in VB, so `Abs` yields 1 (`RightToLeft.Yes`). False
        ' gives 0 (`RightToLeft.No`).
        Dim nRTL As Integer = Math.Abs(CType(gbRTL, Integer))
        cboFont.RightToLeft = CType(nRTL, RightToLeft)
        nudSymbolSize.RightToLeft = CType(nRTL, RightToLeft)
        dgSymbol.RightToLeft = CType(nRTL, RightToLeft)
        dgRecentSymbol.RightToLeft = CType(nRTL, RightToLeft)
        txtImage.RightToLeft = CType(nRTL, RightToLeft)
        dgImage.RightToLeft = CType(nRTL, RightToLeft)
        dgRecentImage.RightToLeft = CType(nRTL, RightToLeft)

        'Add any initialization after the InitializeComponent() call.
    End Sub

#End Region

#Region " Properties "
    Dim _DbUserPreference As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference = goUserPreference
    Public WriteOnly Property DbUserPreference() As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference
        Set(ByVal value As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference)
            _DbUserPreference = value
        End Set
    End Property
#End Region

#Region " Frm Load "

    Private Sub frmMapSymbol_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Built before either tab is filled, because `SetCustomTab` checks `moIcon` to fill blank
        ' and failed cells.
        moIcon = GetSymbolImg("", dgImage.Font, dgImage.DefaultCellStyle.BackColor, New Size(1, 1))
        mbFormLoad = False

        ' If Custom Path is available from .INI file use it
        If Not String.IsNullOrEmpty(gsLastSavedCustomSymbolLocation) Then
            ' `AddFile` stores the folder of the last added image in this global, so a later
            ' opening of the form lists that folder.
            msSymbolFolder = gsLastSavedCustomSymbolLocation
        End If

        UpdatePicMRU()
        ApplyLanguageSettings()
        ' The symbol tab goes first, so that `cboFont` and the colour, size and opacity controls
        ' hold the object's values before `mbFormLoad` turns True and `SetSymbolPreview` reads
        ' them.
        SetSymbolTab()
        SetCustomTab()
        mbFormLoad = True
        ' Preview for font symbol
        SetSymbolPreview()

        ' Preview for custom image symbol
        If meObjType = ObjectType.BreakLegend Then
            ' `SymbolImage` holds a full path. Only its file name is passed on, and
            ' `SetImagePreview` joins that name to the current `msSymbolFolder`.
            If Not moLegend.SymbolImage = "" Then
                SetImagePreview(System.IO.Path.GetFileName(moLegend.SymbolImage))
            End If
        Else

        End If
    End Sub

#End Region

#Region " Functions "

    Private Sub ApplyLanguageSettings()
        Me.Text = DILanguage.GetLanguageString("ADVMAP_SYMBOL")
        tpSymbol.Text = DILanguage.GetLanguageString("ADVMAP_SYMBOL")
        tpCustom.Text = DILanguage.GetLanguageString("ADVMAP_CUSTOM")
        lblRecentSymbol.Text = DILanguage.GetLanguageString("ADVMAP_REC_USED_SYM")
        lblPreviewCaption.Text = DILanguage.GetLanguageString("PREVIEW")
        lblRecentImages.Text = DILanguage.GetLanguageString("ADVMAP_REC_USED_SYM")
        lblImgPrevCaption.Text = DILanguage.GetLanguageString("PREVIEW")
        lblOpacity.Text = DILanguage.GetLanguageString("OPACITY")

        ' Tooltips
        Dim oToolTip As New ToolTip
        oToolTip.SetToolTip(Me.btnAddSymbol, DILanguage.GetLanguageString("ADVMAP_ADD_TO_CUSTOM"))

        'OK and Cancel buttons
        oToolTip.SetToolTip(Me.btnOk, DILanguage.GetLanguageString("OK"))
        oToolTip.SetToolTip(Me.btnCancel, DILanguage.GetLanguageString("CANCEL"))

        ' Browse
        oToolTip.SetToolTip(Me.btnBrowse, DILanguage.GetLanguageString("BROWSE"))
    End Sub

    Private Sub SetSymbolTab()
        ' Cleared so that setting `cboFont.SelectedIndex` and the numeric controls below does not
        ' run `SetSymbolPreview` halfway through filling. It is set back to True at the end.
        mbFormLoad = False

        ' Initialize objects
        Dim aFamily() As FontFamily = FontFamily.GetFamilies(Me.CreateGraphics)
        Dim aFont As FontFamily
        Dim i, j As Integer
        Dim strLegendFont As String = String.Empty

        ' Set Fonts for Break Legend
        If meObjType = ObjectType.BreakLegend Then
            ' The font family name of the current symbol. It is used only to preselect the
            ' matching entry in the font combo.
            strLegendFont = moLegend.MarkerFont.FontFamily.Name
            ' Set Fonts for Feature Info
        ElseIf meObjType = ObjectType.FeatureInfo Then
            strLegendFont = moFeatureInfo.SymbolFont.FontFamily.Name
        End If

        ' Fill Fonts Collection
        For i = 0 To aFamily.Length - 1
            aFont = aFamily(i)
            ' Append fonts in Combo Box
            Me.cboFont.Items.Add(aFont.Name)
            ' Set Font selected in the Grid 
            If (aFont.Name = strLegendFont) Then
                ' `i` is the position in `aFamily`. It points at the same combo item only because
                ' the items are appended in `aFamily` order. The index change also fires
                ' `cboFont_SelectedIndexChanged`, which sets `dgSymbol.Font`.
                Me.cboFont.SelectedIndex = i
            End If
        Next

        Try
            If meObjType = ObjectType.BreakLegend Then
                ' Alpha 0..255 is shown as a 0..100 percent. For example, alpha 128 gives
                ' 128/255*100 = 50.2, which becomes 50.
                nudSymbolOpacity.Value = CInt(moLegend.Color.A / 255 * 100)
                ' Assigned after the opacity, because the opacity's `ValueChanged` handler
                ' rewrites `lblSymbolColor.BackColor` from the old colour. This line then sets the
                ' real colour with its own alpha.
                lblSymbolColor.BackColor = moLegend.Color
                nudSymbolSize.Value = moLegend.MarkerSize
                dgSymbol.Font = New Font(moLegend.MarkerFont.FontFamily, 12)
            ElseIf meObjType = ObjectType.FeatureInfo Then
                nudSymbolOpacity.Value = CInt(moFeatureInfo.SymbolColor.A / 255 * 100)
                lblSymbolColor.BackColor = moFeatureInfo.SymbolColor
                nudSymbolSize.Value = moFeatureInfo.SymbolSize
                dgSymbol.Font = New Font(moFeatureInfo.SymbolFont.FontFamily, 12)
            End If
        Catch ex As Exception
            Console.Write(ex.Message)
        End Try

        ' Fill Main Symbol Grid 
        dgSymbol.ForeColor = Color.Black
        dgSymbol.Rows.Clear()
        dgSymbol.Columns.Clear()

        dgRecentSymbol.ForeColor = Color.Black
        dgRecentSymbol.Rows.Clear()
        dgRecentSymbol.Columns.Clear()
        ' Add Columns of width equal to image width
        Dim oColSymbol As New DataGridViewTextBoxColumn
        ' Each of the 16 columns takes a sixteenth of the grid width less one pixel. A 400-pixel
        ' grid gives columns 24 wide.
        oColSymbol.Width = CInt(dgSymbol.Width / 16 - 1)
        For i = 0 To 15
            dgSymbol.Columns.Add(CType(oColSymbol.Clone, DataGridViewColumn))
            dgRecentSymbol.Columns.Add(CType(oColSymbol.Clone, DataGridViewColumn))
        Next

        ' Add Rows for Symbol Grid
        Dim oRowSymbol As New DataGridViewRow
        ' 14 rows of 16 cells make 224 cells, one for each character code from 32 to 255.
        For i = 0 To 13
            dgSymbol.Rows.Add(oRowSymbol.Clone)
        Next

        ' Add Rows for Recent Symbols Grid
        dgRecentSymbol.Rows.Add(oRowSymbol.Clone)

        ' Add Symbols
        j = 32
        ' Codes run row by row from 32, so cell (row, col) holds `Chr(32 + row*16 + col)`.
        ' `SetSymbolPreview` relies on this layout to turn a cell back into a character.
        For i = 0 To 13
            For x As Integer = 0 To 15
                dgSymbol.Rows(i).Cells(x).Value = Chr(j)
                dgSymbol.Rows(i).Cells(x).Style.SelectionBackColor = Color.Blue
                dgSymbol.Rows(i).Cells(x).Style.SelectionForeColor = Color.White

                ' Set Current Symbol as Selected in Grid
                If meObjType = ObjectType.BreakLegend Then
                    ' The cell whose character equals the object's current symbol character is
                    ' preselected. `SetSymbolPreview` later reads it from `SelectedCells`.
                    If moLegend.MarkerChar = Chr(j) Then
                        dgSymbol.Rows(i).Cells(x).Selected = True
                    End If
                ElseIf meObjType = ObjectType.FeatureInfo Then
                    If moFeatureInfo.SymbolChar = Chr(j) Then
                        dgSymbol.Rows(i).Cells(x).Selected = True
                    End If
                End If
                j += 1
            Next
        Next

        ' The recent fonts fill the single row from column 0. Each entry supplies its own
        ' character code, font name, size and ARGB colour.
        If goUserPreference.Mapping.RecentMapFonts.Count > 0 Then
            ' Set Recent Symbols
            For i = 0 To goUserPreference.Mapping.RecentMapFonts.Count - 1
                dgRecentSymbol.Rows(0).Cells(i).Value = Chr(goUserPreference.Mapping.RecentMapFonts(i).CharacterIndex)
                ' Each recent cell keeps the font and colour it was saved with.
                ' `dgRecentSymbol_CellEnter` copies these straight into the preview.
                dgRecentSymbol.Rows(0).Cells(i).Style.Font = New Font(goUserPreference.Mapping.RecentMapFonts(i).FontName, CType(goUserPreference.Mapping.RecentMapFonts(i).FontSize, Single))
                dgRecentSymbol.Rows(0).Cells(i).Style.ForeColor = System.Drawing.Color.FromArgb(goUserPreference.Mapping.RecentMapFonts(i).FontColor)
                dgRecentSymbol.Rows(0).Cells(i).Style.SelectionBackColor = Color.Blue
                dgRecentSymbol.Rows(0).Cells(i).Style.SelectionForeColor = Color.White
            Next
        Else
            ' With no recent fonts, every cell gets "". `dgRecentSymbol_CellEnter` skips cells
            ' holding "".
            For i = 0 To dgRecentSymbol.ColumnCount - 1
                dgRecentSymbol.Rows(0).Cells(i).Value = ""
            Next
        End If

        mbFormLoad = True
    End Sub

    ''' <summary>
    ''' `sSelFile`, when given, is a bare file name inside `msSymbolFolder` that should end up
    ''' selected and previewed. `AddFile` passes it after a copy. With no argument, the selection
    ''' follows the object's current image.
    ''' </summary>
    Private Sub SetCustomTab(Optional ByVal sSelFile As String = "")
        mbFormLoad = False

        Dim aFile As System.IO.FileInfo
        Dim i, iYCount, iXCount, iImgW, iImgH As Integer
        Dim oImg As Image
        dgImage.Rows.Clear()
        dgImage.Columns.Clear()

        ' Add Columns of width equal to image width
        Dim oColImg As New DataGridViewImageColumn
        ' 16 image columns. Images are scaled to the size of the first cell, so the column width
        ' sets the thumbnail width.
        oColImg.Width = CInt(dgImage.Width / 16)
        For i = 0 To 15
            dgImage.Columns.Add(CType(oColImg.Clone(), DataGridViewColumn))
        Next

        Dim oRowImg As New DataGridViewRow

        ' If folder does not exists create it
        If System.IO.Directory.Exists(msSymbolFolder) Then

            ' Add Rows as per the number of files
            Dim oDir As New System.IO.DirectoryInfo(msSymbolFolder)
            Dim oAryFileInfo() As System.IO.FileInfo = oDir.GetFiles
            ' One row for every started block of 16 files. For example, 20 files gives
            ' Ceiling(1.25) = 2 rows (indexes 0 and 1), and 0 files gives no rows.
            For i = 0 To CType(Math.Ceiling(oAryFileInfo.Length / 16) - 1, Integer)
                dgImage.Rows.Add(oRowImg.Clone)
            Next

            iYCount = 0
            iXCount = 0

            If dgImage.RowCount > 0 Then
                ' Read only when a row exists. With an empty folder both sizes stay 0, and the
                ' file loop below does not run.
                iImgW = CType(dgImage.Rows(0).Cells(0).Size.Width, Integer)
                iImgH = CType(dgImage.Rows(0).Cells(0).Size.Height, Integer)
            End If

            ' Add custom images
            For Each aFile In oAryFileInfo
                Try
                    oImg = GetImage(aFile.FullName, iImgW, iImgH)
                    dgImage.Rows(iYCount).Cells(iXCount).Value = oImg
                    dgImage.Rows(iYCount).Cells(iXCount).Style.SelectionBackColor = Color.Blue
                    ' The lower-cased file name in `ToolTipText` is the only link from a cell back
                    ' to its file. The preview, cell-enter and delete code all read it, and an
                    ' empty tooltip marks a cell with no file.
                    dgImage.Rows(iYCount).Cells(iXCount).ToolTipText = aFile.Name.ToLower()

                    ' Set Current Image as Selected in Grid
                    If meObjType = ObjectType.BreakLegend Then
                        If System.IO.Path.GetFileName(moLegend.SymbolImage).ToLower = aFile.Name.ToLower Then
                            ' Finding the legend's current image in the folder switches the form
                            ' to the custom tab (index 1). `btnOk_Click` then treats the symbol as
                            ' an image.
                            Me.tcSymbol.SelectedIndex = 1
                            If sSelFile = "" Then
                                dgImage.Rows(iYCount).Cells(iXCount).Selected = True
                            End If
                        End If
                    ElseIf meObjType = ObjectType.FeatureInfo Then
                        If Not IsNothing(moFeatureInfo.SymbolImage) Then
                            If Me.tcSymbol.SelectedIndex <> 1 Then
                                Me.tcSymbol.SelectedIndex = 1
                            End If
                        End If
                    End If

                    ' A freshly added file's name wins over the object's current image. Its cell
                    ' is selected and the preview is loaded from it.
                    If sSelFile <> "" Then
                        If sSelFile.ToLower = aFile.Name.ToLower Then
                            dgImage.Rows(iYCount).Cells(iXCount).Selected = True
                            SetImagePreview(sSelFile)
                        End If
                    End If
                Catch ex As Exception
                    ' In case of error, set Symbol as ICON
                    If Not IsNothing(moIcon) Then
                        ' A file that cannot be loaded still fills its cell, with the filler icon,
                        ' and keeps its name in the tooltip. Deleting it with the Delete key still
                        ' works.
                        dgImage.Rows(iYCount).Cells(iXCount).Value = moIcon
                    End If
                    dgImage.Rows(iYCount).Cells(iXCount).ToolTipText = aFile.Name.ToLower
                End Try
                iXCount += 1
                ' Increase row count after sixteen column
                If iXCount / 16 = CType(iXCount / 16, Integer) Then
                    iXCount = 0
                    iYCount += 1
                End If
            Next

            ' Filling additional blank cells with Symbol Icon
            If Not IsNothing(moIcon) And iXCount <> 0 Then
                ' The cells left in the last row get the filler icon and an empty tooltip, so
                ' entering them clears the preview. In the 20-file example, columns 4 to 15 of row
                ' 1 are filled.
                For iXCount = iXCount To 15
                    dgImage.Rows(iYCount).Cells(iXCount).Value = moIcon
                    dgImage.Rows(iYCount).Cells(iXCount).ToolTipText = ""
                Next
            End If
        Else
            ' Create Folder
            System.IO.Directory.CreateDirectory(msSymbolFolder)
            ' A new folder is empty, but one blank row is still added so that the grid has a row.
            dgImage.Rows.Add(oRowImg.Clone)
        End If

        ' Fill Recent Image Grid
        dgRecentImage.Rows.Clear()
        dgRecentImage.Columns.Clear()

        ' Add Columns of width equal to image width
        For i = 0 To 15
            dgRecentImage.Columns.Add(CType(oColImg.Clone(), DataGridViewColumn))
        Next
        ' Add Rows for Recent Symbols Grid
        dgRecentImage.Rows.Add(oRowImg.Clone)
        ' Add Recent Images
        If goUserPreference.Mapping.RecentMapPictures.Count > 0 Then
            ' Set Recent Symbols
            For i = 0 To goUserPreference.Mapping.RecentMapPictures.Count - 1
                ' Recent pictures are stored as bare names and resolved against the current
                ' `msSymbolFolder`. A name not present in that folder leaves its cell without an
                ' image.
                If System.IO.File.Exists(msSymbolFolder & "\" & goUserPreference.Mapping.RecentMapPictures(i).RecentPicture) Then
                    oImg = GetImage(msSymbolFolder & "\" & goUserPreference.Mapping.RecentMapPictures(i).RecentPicture, CType(dgRecentImage.Rows(0).Cells(0).Size.Width, Integer), dgRecentImage.Rows(0).Cells(0).Size.Height)
                    dgRecentImage.Rows(0).Cells(i).Value = oImg
                    dgRecentImage.Rows(0).Cells(i).ToolTipText = goUserPreference.Mapping.RecentMapPictures(i).RecentPicture.ToLower()
                End If
            Next
            ' Set additional blank cell with Recent Used Icon
            If Not IsNothing(moIcon) Then
                ' Cells past the last recent picture get the filler icon and an empty tooltip.
                For i = goUserPreference.Mapping.RecentMapPictures.Count To 15
                    dgRecentImage.Rows(0).Cells(i).Value = moIcon
                    dgRecentImage.Rows(0).Cells(i).ToolTipText = ""
                Next
            End If
        Else
            ' Set additional blank cell with Recent Used Icon
            If Not IsNothing(moIcon) Then
                For i = 0 To 15
                    dgRecentImage.Rows(0).Cells(i).Value = moIcon
                    dgRecentImage.Rows(0).Cells(i).ToolTipText = ""
                Next
            End If
        End If

        mbFormLoad = True
    End Sub

#End Region

#Region " Form Button Click Events "

    ''' <summary>
    ''' Closes without writing anything to `moLegend` or `moFeatureInfo`.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        UpdatePicMRU()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Tab 0 saves the font character from `lblSymbolPreview`. Tab 1 saves the image held by
    ''' `lblImagePreview`. The tab showing when OK is pressed decides which kind of symbol the
    ''' object gets.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Select Case Me.tcSymbol.SelectedIndex
            Case 0
                ' Font Based Symbol
                ' For Break Legend 
                If meObjType = ObjectType.BreakLegend Then
                    With moLegend
                        .SymbolImage = ""
                        ' Colour, size and font are taken from the preview label rather than from
                        ' the controls. The preview already combines the colour with its opacity,
                        ' and the chosen family with the chosen size.
                        .Color = lblSymbolPreview.ForeColor
                        .MarkerType = MarkerStyle.Symbol
                        .MarkerSize = CType(lblSymbolPreview.Font.Size, Integer)
                        .MarkerFont = lblSymbolPreview.Font
                        If Not (lblSymbolPreview.Text = "") Then
                            ' `CType` of a String to Char takes its first character. The
                            ' recent-fonts list only grows when a character is actually present.
                            .MarkerChar = CType(lblSymbolPreview.Text, Char)
                            SetFontMRU()
                        End If
                    End With
                ElseIf meObjType = ObjectType.FeatureInfo Then
                    With moFeatureInfo
                        .SymbolImage = Nothing
                        .SymbolColor = lblSymbolPreview.ForeColor
                        .SymbolSize = CType(lblSymbolPreview.Font.Size, Integer)
                        .SymbolFont = lblSymbolPreview.Font
                        If Not (lblSymbolPreview.Text = "") Then
                            .SymbolChar = CType(lblSymbolPreview.Text, Char)
                            .SymbolSet = True
                            SetFontMRU()
                        End If
                    End With
                End If
            Case 1
                ' Custom Image Based Symbol
                ' For Break Legend 
                If meObjType = ObjectType.BreakLegend Then
                    With moLegend
                        If Not IsNothing(lblImagePreview.Image) Then
                            ' `lblImagePreview.Tag` holds the full path of the previewed file. The
                            ' legend only takes that path if the file still exists.
                            If System.IO.File.Exists(CType(lblImagePreview.Tag, String)) Then
                                .SymbolImage = CType(lblImagePreview.Tag, String)
                                SetPicMRU()
                            End If
                        End If
                    End With
                ElseIf meObjType = ObjectType.FeatureInfo Then
                    With moFeatureInfo
                        If Not IsNothing(lblImagePreview.Image) Then
                            ' Feature info takes the preview `Image` object itself, loaded at
                            ' 100x100 by `SetImagePreview`, rather than a path.
                            .SymbolImage = lblImagePreview.Image
                            .SymbolSet = True
                            SetPicMRU()
                        End If
                    End With
                End If
        End Select
        Me.Close()
    End Sub
#End Region

#Region " MRU "

    Private Sub SetFontMRU()
        ' Stores the font name, the code of the first preview character, the ARGB colour and the
        ' size truncated to Integer. `SetSymbolTab` rebuilds a recent cell from exactly these four
        ' values.
        goUserPreference.Mapping.RecentMapFonts.Add(New [Lib].DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce.MapFont(lblSymbolPreview.Font.Name, Asc(lblSymbolPreview.Text(0)), lblSymbolPreview.ForeColor.ToArgb, CType(lblSymbolPreview.Font.Size, Integer)))
    End Sub

    Private Sub UpdatePicMRU()
    End Sub

    Private Sub SetPicMRU()
        Dim sFileName As String
        ' Only the lower-cased file name is kept, so a recent picture is later looked up in
        ' whatever `msSymbolFolder` is current. Appending "" turns a Nothing `Tag` into an empty
        ' string.
        sFileName = System.IO.Path.GetFileName(CStr(lblImagePreview.Tag & "")).ToLower
        goUserPreference.Mapping.RecentMapPictures.Add(New [Lib].DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce.MapPicture(sFileName))
    End Sub

#End Region

#Region " Font Symbol "

    Private Sub cboFont_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFont.SelectedIndexChanged
        Try
            ' The grid shows its characters in the chosen family at a fixed size of 12. The
            ' preview uses the size from `nudSymbolSize` instead.
            Me.dgSymbol.Font = New Font(Me.cboFont.Text, 12)
            SetSymbolPreview()
        Catch ex As Exception
            Console.Write(ex.Message)
        End Try
    End Sub

    Private Sub lblSymbolColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSymbolColor.Click
        clrDlg.Color = lblSymbolColor.BackColor
        If clrDlg.ShowDialog() = DialogResult.Cancel Then Exit Sub
        ' The dialog supplies RGB and the opacity control supplies alpha. For example, 50 percent
        ' gives `Convert.ToInt32(127.5)`, which rounds to even: 128.
        lblSymbolColor.BackColor = Color.FromArgb(Convert.ToInt32(nudSymbolOpacity.Value * 255 / 100), clrDlg.Color)
        SetSymbolPreview()
    End Sub

    Private Sub nudPolyFillOpacity_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudSymbolOpacity.ValueChanged
        ' Keeps RGB and recomputes only alpha from the percent, so the colour swatch always
        ' carries the opacity used by the preview.
        lblSymbolColor.BackColor = Color.FromArgb(Convert.ToInt32(nudSymbolOpacity.Value * 255 / 100), lblSymbolColor.BackColor.R, lblSymbolColor.BackColor.G, lblSymbolColor.BackColor.B)
        SetSymbolPreview()
    End Sub

    Private Sub nudSymbolSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudSymbolSize.ValueChanged
        SetSymbolPreview()
    End Sub

    Private Sub dgSymbol_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgSymbol.CellEnter
        ' The entered cell is the chosen symbol: the grid can raise CellEnter before it moves
        ' its selection to that cell.
        SetSymbolPreview(e.RowIndex, e.ColumnIndex)
    End Sub

    Private Sub dgRecentSymbol_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgRecentSymbol.CellEnter
        ' Ignored while the grids are being rebuilt.
        If Not mbFormLoad Then Exit Sub
        ' The entered cell is the chosen symbol (the grid can raise CellEnter before it moves its
        ' selection).
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            Dim oCell As DataGridViewCell = dgRecentSymbol.Rows(e.RowIndex).Cells(e.ColumnIndex)
            ' Blank recent cells hold "" and are skipped. The preview then gets the cell's own
            ' stored character, colour and font, and the colour and size controls are left
            ' unchanged.
            If oCell.Value <> "" Then
                Try
                    Me.lblSymbolPreview.Text = CType(oCell.Value, String)
                    Me.lblSymbolPreview.ForeColor = oCell.Style.ForeColor
                    Me.lblSymbolPreview.Font = oCell.Style.Font
                Catch ex As Exception
                    Console.Write(ex.Message)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns a symbol-grid cell back into its character. Without an explicit cell, the first
    ''' selected cell is used, and nothing changes when none is selected.
    ''' </summary>
    Private Sub SetSymbolPreview(Optional ByVal rowIndex As Integer = -1, Optional ByVal columnIndex As Integer = -1)
        If Not mbFormLoad Then Exit Sub
        ' Without a cell given, the selected cell is the symbol.
        If rowIndex < 0 OrElse columnIndex < 0 Then
            If dgSymbol.SelectedCells.Count = 0 Then Exit Sub
            rowIndex = dgSymbol.SelectedCells(0).RowIndex
            columnIndex = dgSymbol.SelectedCells(0).ColumnIndex
        End If
        Try
            ' Inverse of the grid fill: row 3, column 1 gives (3+2)*16+1 = 81, the same code the
            ' fill loop put there (32 + 3*16 + 1).
            Me.lblSymbolPreview.Text = Chr((rowIndex + 2) * 16 + columnIndex)
            Me.lblSymbolPreview.ForeColor = Me.lblSymbolColor.BackColor
            ' The family comes from `dgSymbol.Font`, which `cboFont` sets. The size comes from
            ' `nudSymbolSize`.
            Me.lblSymbolPreview.Font = New Font(Me.dgSymbol.Font.FontFamily, Convert.ToSingle(Me.nudSymbolSize.Value))
        Catch ex As Exception
            Console.Write(ex.Message)
        End Try
    End Sub

    Private Sub btnAddSymbol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSymbol.Click
        ' Get Symbol Image and save it inside Symbol Folder
        GetSymbolImage(GetValidFileName(Date.Now.ToString))
        ' Rebuilds the image grid so the newly saved PNG appears in it.
        SetCustomTab()
    End Sub

    ''' <summary>
    ''' Renders the preview character in its font and colour to a PNG named `sFileName` in
    ''' `msSymbolFolder`. It is then listed like any other custom image.
    ''' </summary>
    Private Sub GetSymbolImage(ByVal sFileName As String)
        Dim oImg As New Bitmap(1, 1)
        Dim oGr As Graphics = Graphics.FromImage(oImg)
        Dim oStrF As SizeF

        ' A 1x1 bitmap serves only to get a `Graphics` for measuring. The real bitmap is then
        ' created at the measured text size.
        oStrF = oGr.MeasureString(Me.lblSymbolPreview.Text, Me.lblSymbolPreview.Font)
        oGr.Dispose()
        oImg.Dispose()

        ' Re-initialize ImageSize
        oImg = New Bitmap(CType(oStrF.Width, Integer), CType(oStrF.Height, Integer))
        ' Drawing starts at 0,0 with anti-aliasing. The PNG format keeps the alpha of the preview
        ' colour.
        oGr = Graphics.FromImage(oImg)

        Try
            oGr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            oGr.FillRectangle(Brushes.Transparent, New Rectangle(0, 0, oImg.Width, oImg.Height))
            Using oBrush As New SolidBrush(Me.lblSymbolPreview.ForeColor)
                oGr.DrawString(Me.lblSymbolPreview.Text, Me.lblSymbolPreview.Font, oBrush, 0, 0)
            End Using

            ' Save errors are only written to debug output, and the grid refresh that follows
            ' simply shows no new image.
            oImg.Save(msSymbolFolder & "\" & sFileName & ".png", System.Drawing.Imaging.ImageFormat.Png)
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try
        oGr.Dispose()
        oImg.Dispose()
    End Sub

#End Region

#Region " Custom Image "

    Private Sub txtImage_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtImage.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Only an existing path is passed on when Enter is pressed.
            If System.IO.File.Exists(txtImage.Text) Then
                AddFile(txtImage.Text)
            End If
        End If
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        ' Uses the main form's shared open dialog. After a cancel, `FileName` stays "", and
        ' `AddFile` ignores it.
        With goFrmMain.OpenFileDialog1
            .Filter = "Image Files(*.Jpg;*.Gif;*.Png;*.Ico)|*.JPG;*.GIF;*.PNG;*.ICO"
            .FileName = ""
            .ShowDialog()
            AddFile(.FileName)
        End With
    End Sub

    ''' <summary>
    ''' Copies a readable image into `msSymbolFolder`, overwriting any file of the same name, then
    ''' rebuilds the image grid with that file selected and previewed. A non-Nothing result from
    ''' `GetImage` is taken as proof that the file is a readable image.
    ''' </summary>
    Private Sub AddFile(ByVal sFileName As String)
        If sFileName.Length > 0 Then
            ' First validate image
            If Not IsNothing(GetImage(sFileName, 32, 22)) Then
                Try
                    ' Folders are compared case-insensitively. A file already in the symbol folder
                    ' is not copied onto itself.
                    If System.IO.Path.GetDirectoryName(sFileName).ToLower = msSymbolFolder.ToLower Then
                        ' Do nothing
                    Else
                        System.IO.File.Copy(sFileName, msSymbolFolder & "\" & System.IO.Path.GetFileName(sFileName), True)
                    End If

                    SetCustomTab(System.IO.Path.GetFileName(sFileName))
                    Me.txtImage.Text = sFileName
                    ' Remembered globally, so the next opening of the form lists this folder (see
                    ' `frmMapSymbol_Load`).
                    gsLastSavedCustomSymbolLocation = msSymbolFolder
                    ' From here on, listing, previews and MRU paths keep using the folder the
                    ' file now lives in.
                    msSymbolFolder = gsLastSavedCustomSymbolLocation
                Catch ex As Exception
                    Debug.Write(ex.Message)
                End Try
            Else
                GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(DI_UCMessageBoxControl.DIMessage.Map_InvalidPicture, GaltaRio.UC.DI_UCMessageBoxControl.Msg_IconType.Error, GaltaRio.UC.DI_UCMessageBoxControl.Msg_ButtonType.OK)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by the image grid and the recent-images grid. The cell's tooltip file name drives the
    ''' preview, and an empty tooltip marks a filler cell, which clears both the image and the path.
    ''' </summary>
    Private Sub dgImage_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgImage.CellEnter, dgRecentImage.CellEnter
        If Not mbFormLoad Then Exit Sub
        Dim Dg As DataGridView = CType(sender, DataGridView)
        ' Check emplty cell
        If Dg.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = "" Then
            lblImagePreview.Image = Nothing
            lblImagePreview.Tag = ""
        Else
            SetImagePreview(Dg.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText)
        End If

    End Sub

    ''' <summary>
    ''' Sets `lblImagePreview.Image` to a 100x100 load of the file and `Tag` to its full path, which
    ''' `btnOk_Click` and `SetPicMRU` read. A missing or unreadable file clears both.
    ''' </summary>
    Private Sub SetImagePreview(ByVal sImgFile As String)
        If System.IO.File.Exists(msSymbolFolder & "\" & sImgFile) Then
            Try
                lblImagePreview.Image = Nothing
                ' The old image is cleared first, so a failed load below never leaves the previous
                ' picture next to a cleared `Tag`.
                lblImagePreview.Image = GetImage(msSymbolFolder & "\" & sImgFile, 100, 100)
                lblImagePreview.Tag = msSymbolFolder & "\" & sImgFile
            Catch ex As Exception
                lblImagePreview.Image = Nothing
                lblImagePreview.Tag = ""
            End Try
        Else
            lblImagePreview.Image = Nothing
            lblImagePreview.Tag = ""
        End If
    End Sub

    ''' <summary>
    ''' Delete removes the file behind the first selected cell from disk and then rebuilds the grid.
    ''' Filler cells have an empty tooltip, and the existence check makes them do nothing.
    ''' </summary>
    Private Sub dgImage_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgImage.KeyUp
        If e.KeyCode = Keys.Delete Then
            If dgImage.SelectedCells.Count > 0 Then
                Try
                    Dim aFile As String = ""
                    aFile = dgImage.SelectedCells(0).ToolTipText
                    If System.IO.File.Exists(msSymbolFolder & "\" & aFile) Then
                        ' Set Empty Symbol image for Break Legend
                        If meObjType = ObjectType.BreakLegend Then
                            ' If the legend uses the deleted file, its image path is cleared so it
                            ' does not point at a file that is gone.
                            If System.IO.Path.GetFileName(moLegend.SymbolImage).ToLower = aFile.ToLower Then
                                moLegend.SymbolImage = ""
                            End If
                        End If

                        lblImagePreview.Image = Nothing
                        lblImagePreview.Tag = ""
                        ' Resetting the attributes to Normal clears a read-only flag that would
                        ' otherwise make `File.Delete` fail.
                        System.IO.File.SetAttributes(msSymbolFolder & "\" & aFile, IO.FileAttributes.Normal)
                        System.IO.File.Delete(msSymbolFolder & "\" & aFile)
                        UpdatePicMRU()
                        SetCustomTab()
                    End If
                Catch ex As Exception
                    Console.Write(ex.Message)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting `e.Cancel` suppresses the grid's default error dialog for cells whose value it
    ''' cannot display, such as image cells left without an image.
    ''' </summary>
    Private Sub dgImage_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) _
                    Handles dgImage.DataError, dgRecentImage.DataError
        'Handles exception with no error message
        e.Cancel = True
    End Sub

#End Region

#Region " ENUM "
    ''' <summary>
    ''' Chooses which object the constructor casts `Obj` to, and which set of properties each branch
    ''' reads and writes: `MarkerFont`, `MarkerChar` and `SymbolImage` path on a legend, or
    ''' `SymbolFont`, `SymbolChar` and `SymbolImage` image on feature info.
    ''' </summary>
    Public Enum ObjectType
        BreakLegend
        FeatureInfo
    End Enum
#End Region

End Class
