''' <summary>
''' A dialog for choosing which indicator–unit–subgroup combination the parent map's active theme
''' shows. On load it fills the combo box from the supplied table and preselects the entry for the
''' active theme, or for the first theme when none is active. Picking a different entry records a
''' pending change. Apply or OK then finds that IUSNId in the map's main data table, passes the
''' row's indicator, unit and subgroup ids to the theme, and redraws the parent map. CurrentIUSNId
''' holds the last applied id, so choosing it again cancels the pending change.
''' </summary>
Public Class frmMapIndicator

    ''' <summary>
    ''' True only while the selection differs from the applied id; OK and Apply do nothing to the
    ''' map unless it is set.
    ''' </summary>
    Private IsThemeChanged As Boolean = False
    Private IUSDataTable As DataTable = Nothing
    ''' <summary>
    ''' The id the map currently shows. It stays -1 until load reads it from the theme.
    ''' </summary>
    Private CurrentIUSNId As Integer = -1

    Private _ParentfrmMap As frmMap
    Public Property ParentfrmMap() As frmMap
        Get
            Return _ParentfrmMap
        End Get
        Set(ByVal value As frmMap)
            _ParentfrmMap = value
        End Set
    End Property

    ''' <summary>
    ''' -1 means no pending choice. Cancel and re-picking the applied id both reset it.
    ''' </summary>
    Private _SelectedIUS As Integer = -1
    Public ReadOnly Property SelectedIUS() As Integer
        Get
            Return _SelectedIUS
        End Get
    End Property

    Public Sub New(ByVal dtIUS As DataTable)
        MyBase.New()
        InitializeComponent()
        ' If the table is Nothing, AddIUS adds no items and the combo stays empty.
        If Not IsNothing(dtIUS) Then
            IUSDataTable = dtIUS
        End If
    End Sub

    Private Sub AddIUS()
        ' All four columns must exist. If any is missing, the combo is left as it was, not even
        ' cleared.
        If Not IsNothing(IUSDataTable) AndAlso IUSDataTable.Columns.Contains("Indicator_Name") _
            AndAlso IUSDataTable.Columns.Contains("Unit_Name") AndAlso IUSDataTable.Columns.Contains("Subgroup_Val") _
            AndAlso IUSDataTable.Columns.Contains("IUSNId") Then
            Dim dtIUS As DataTable = IUSDataTable
            Me.cmbIUS.Items.Clear()
            Dim drow As DataRow
            For Each drow In dtIUS.Rows
                ' Rows that repeat an IUSNId appear only once, and the first row's text is kept.
                If Not ComboBoxContainsIUS(CType(drow("IUSNId"), Integer)) Then
                    ' Shown text joins the three names, e.g. "Population - Number - Total".
                    Dim comboKeyValue As New ComboKeyValue(drow("IUSNId"), drow("Indicator_Name").ToString & " - " & drow("Unit_Name").ToString & " - " & drow("Subgroup_Val").ToString)
                    Me.cmbIUS.Items.Add(comboKeyValue)
                End If
            Next

        End If
    End Sub

    Private Function ComboBoxContainsIUS(ByVal IUSNId As Integer) As Boolean
        Dim value As Boolean = False
        If Me.cmbIUS.Items.Count > 0 Then
            Dim item As Object
            For Each item In Me.cmbIUS.Items
                If CType(item, ComboKeyValue).KeyNId = IUSNId Then
                    value = True
                    Exit For
                End If
            Next
        End If
        Return value
    End Function

    Private Sub cmbIUS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIUS.SelectedIndexChanged
        If Me.cmbIUS.Items.Count > 0 Then
            Dim IUS As Integer = CType(CType(Me.cmbIUS.SelectedItem, ComboKeyValue).KeyNId, Integer)
            If IUS <> -1 Then
                ' Re-picking the applied id disables Apply but leaves OK enabled, so OK then just
                ' closes.
                If CurrentIUSNId <> IUS Then
                    _SelectedIUS = CType(CType(Me.cmbIUS.SelectedItem, ComboKeyValue).KeyNId, Integer)
                    IsThemeChanged = True
                    btnApply.Enabled = True
                    btnOk.Enabled = True
                Else
                    IsThemeChanged = False
                    btnApply.Enabled = False
                    _SelectedIUS = -1
                End If
            Else
            End If
        End If
    End Sub

    Private Sub UpdateTheme()
        Dim SelectedMap As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map = _ParentfrmMap.Map
        Try
            If Not IsNothing(SelectedMap) Then
                ' Builds a filter such as "IUSNId = 42". If no row matches, the theme and
                ' CurrentIUSNId are unchanged.
                Dim drows() As DataRow = SelectedMap.DIDataView.MainDataTable.Select("" & "IUSNId" & " = " & _SelectedIUS)
                If drows.Length > 0 Then
                    Dim currentTheme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = SelectedMap.Themes.GetActiveTheme()
                    If IsNothing(currentTheme) Then
                        currentTheme = SelectedMap.Themes(0)
                    End If
                    SelectedMap.UpdateTheme(currentTheme, drows(0)("Indicator_NId"), drows(0)("Unit_NId"), drows(0)("Subgroup_Val_NId"))
                    ' Recorded only after the theme update, so later comparisons reflect what the
                    ' map shows.
                    CurrentIUSNId = _SelectedIUS
                End If
            End If
        Catch
            ' Rethrown so the button handlers can show the message.
            Throw
        End Try

    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If IsThemeChanged Then
            Try
                UpdateTheme()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
                ' On failure the dialog stays open with the change still pending.
                Return
            End Try
            ParentfrmMap.SetMapImage()
            IsThemeChanged = False
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel does not undo a theme change already made through Apply.
        _SelectedIUS = -1
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        If IsThemeChanged Then
            Try
                UpdateTheme()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
                Return
            End Try
            ParentfrmMap.SetMapImage()
            btnApply.Enabled = False
            IsThemeChanged = False
        End If
    End Sub

    Private Sub frmMapIndicator_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.CenterToParent()
        ' After centring, the dialog is moved to 100 pixels below the parent's top edge.
        Me.Top = ParentfrmMap.Top + 100
        ApplyLanguage()
        AddIUS()
        Dim CurrentTheme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = ParentfrmMap.Map.Themes.GetActiveTheme()
        Dim row As Object

        If IsNothing(CurrentTheme) Then
            CurrentTheme = ParentfrmMap.Map.Themes(0)
        End If

        If Not IsNothing(CurrentTheme) Then
            ' Both ids are set before the item is selected, so the SelectedIndexChanged raised by
            ' that selection sees equal ids and leaves Apply disabled.
            _SelectedIUS = CurrentTheme.IUSNid
            CurrentIUSNId = CurrentTheme.IUSNid
        End If

        For Each row In Me.cmbIUS.Items
            If CType(row, ComboKeyValue).KeyNId = CurrentIUSNId Then
                Me.cmbIUS.SelectedItem = row
                Exit For
            End If
        Next
    End Sub

    Private Sub ApplyLanguage()
        Dim tp As New ToolTip
        With tp
            .SetToolTip(btnOk, GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("OK"))
            .SetToolTip(btnCancel, GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("CANCEL"))
            .SetToolTip(btnApply, GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("APPLY"))
        End With
        Me.Text = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("INDICATOR")
        GaltaRio.UC.Common.CommonUtility.ApplyFont(Me)
    End Sub

End Class

Public Class ComboKeyValue
    Public KeyNId As Object
    Public Value As String
    Public Sub New(ByVal NewValue As Object, ByVal NewDescription As String)
        Me.KeyNId = NewValue
        Me.Value = NewDescription
    End Sub

    ''' <summary>
    ''' The combo box displays this text, while KeyNId carries the id.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Value
    End Function
End Class
