' Text box column for a Windows Forms DataGrid that lets its owner restyle or lock each cell
' through the CheckCellGlobal event, and that grows row heights to fit wrapped text. Paint and
' Edit each build a DataGridEnableEventArgs for the cell, raise the event, then follow the flags
' the handler set. Row heights are changed through reflection on the grid's internal row objects,
' which GetHeightList collects into arHeights on the first paint, after a failed lookup and when
' the last row is edited. Paint needs the column to belong to a table style that is already
' attached to a grid.
Imports System.Drawing.Drawing2D
Imports System.Reflection
Public Class DataGridGlobalTextBoxColumn
    Inherits DataGridTextBoxColumn
    Private _col As Integer
    ''' <summary>
    ''' When True, Edit opens the editor even for cells the handler disabled, so only the colouring
    ''' is affected.
    ''' </summary>
    Private _chgClrOnly As Boolean = False
    Private WithEvents _icons As ImageList
    ''' <summary>
    ''' Grid row objects indexed by row number in Paint, rebuilt by GetHeightList.
    ''' </summary>
    Private arHeights As ArrayList
    Private WithEvents dg As DataGrid
    ''' <summary>
    ''' The default format is used both to measure and to draw, so the measured height matches the
    ''' wrapped text.
    ''' </summary>
    Private mDrawTxt As New StringFormat

    Public Sub New(ByVal column As Integer, Optional ByVal p_ImageList As ImageList = Nothing, Optional ByVal ChangeClrOnly As Boolean = False)
        MyBase.New()
        ' Handlers receive this value as Column, one above the index passed in: column 0 is
        ' reported as 1.
        _col = column + 1
        _chgClrOnly = ChangeClrOnly
        _icons = p_ImageList
    End Sub

    Public Delegate Sub GlobalCellEventHandler(ByVal sender As Object, ByVal e As DataGridEnableEventArgs)
    Public Event CheckCellGlobal As GlobalCellEventHandler

    Private Sub Iconclicked(ByVal sender As Object, ByVal e As System.EventArgs)
        MsgBox("YES..")
    End Sub
    Dim icon1 As Image

    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)

        ' A Static local keeps its value between calls on this instance, so the grid and the row
        ' list are fetched on the first paint only.
        Static bFirst As Boolean = True
        If bFirst Then
            dg = Me.DataGridTableStyle.DataGrid
            GetHeightList()
        End If
        g.FillRectangle(backBrush, bounds)

        Dim sText As String
        ' get the value of the cell:
        sText = GetColumnValueAtRow(source, rowNum).ToString

        Dim dSize As New RectangleF(bounds.X, bounds.Y, bounds.Width, bounds.Height)

        dSize.Inflate(0, -1)

        ' Text is measured against the column width, so long text wraps and yields a taller
        ' height.
        Dim Ats As SizeF = g.MeasureString(sText, TextBox.Font, Me.Width, mDrawTxt)


        Dim ht As Integer = Ats.Height
        Dim curHt As Integer
        Dim pInfo As PropertyInfo

        Try
            'Set the row height so that it can show the complete text
            pInfo = arHeights(rowNum).GetType.GetProperty("Height")
            curHt = pInfo.GetValue(arHeights(rowNum), Nothing)
            ' Rows only grow: a row of 18 px whose text measures 30 px becomes 33 px, and shorter
            ' text leaves the row alone.
            If ht > curHt Then
                pInfo.SetValue(arHeights(rowNum), ht + 3, Nothing)
                Dim sz As Size = dg.Size
                ' Shrinking the grid by one pixel and restoring it makes the grid lay out again
                ' with the new row height.
                dg.Size = New Size(sz.Width - 1, sz.Height - 1)
                dg.Size = sz
            End If

        Catch
            ' A missing or stale row list lands here, for example when the row number is past its
            ' end; the list is rebuilt and the height is applied on a later paint.
            GetHeightList()
        End Try
        Dim gbEnableV As Boolean = True
        Dim myForeBrush As SolidBrush
        Dim myBackBrush As SolidBrush = Nothing
        myForeBrush = New SolidBrush(ColorTranslator.FromHtml(goUserPreference.General.GlobalColor))

        Dim dEnableArgs As New DataGridEnableEventArgs(rowNum, _col, gbEnableV)

        RaiseEvent CheckCellGlobal(Me, dEnableArgs)


        ' The preference colour applies only to cells the handler both disabled and marked
        ' ClrGlobal.
        If Not dEnableArgs.EnableValue AndAlso dEnableArgs.ClrGlobal Then foreBrush = myForeBrush

        If dEnableArgs.ApplyBGClr Then
            myBackBrush = New SolidBrush(ColorTranslator.FromHtml(dEnableArgs.BackClr))
            backBrush = myBackBrush
        End If

        If dEnableArgs.ApplyForeClr Then
            ' The earlier brush is disposed before it is replaced, since only the last one reaches
            ' the disposal at the end.
            myForeBrush.Dispose()
            myForeBrush = New SolidBrush(ColorTranslator.FromHtml(dEnableArgs.ForeClr))
            foreBrush = myForeBrush
        End If
        If dEnableArgs.ApplyFont Then
            ' The font stays on the column's TextBox, so later cells and measurements use it until
            ' a handler sets another.
            TextBox.Font = dEnableArgs.TextFont
        End If

        If dEnableArgs.ShowFootnote Then
            ' Footnote cells are drawn by the base class without right alignment, then image 17 of
            ' the list is drawn in the top right corner over a cleared patch.
            MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, False)

            icon1 = _icons.Images.Item(17)
            Dim imgRect As New Rectangle(bounds.X + bounds.Width - icon1.Size.Width, bounds.Y, icon1.Size.Width, icon1.Size.Height)
            g.FillRectangle(backBrush, imgRect)
            g.DrawImage(icon1, imgRect)
            icon1.Dispose()

            bounds.X = bounds.X + imgRect.Width
            bounds.Width = bounds.Width - imgRect.Width
        ElseIf dEnableArgs.ApplyBGClr Then
            If (gbRTL) Then
                MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
            Else
                MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
            End If
        Else
            ' Plain cells skip the base paint and draw wrapped text inside bounds shrunk by one
            ' pixel at the top and bottom.
            g.DrawString(sText, TextBox.Font, foreBrush, dSize, mDrawTxt)
        End If
        ' Only brushes created here are disposed; the ones passed in belong to the grid.
        myForeBrush.Dispose()
        If myBackBrush IsNot Nothing Then myBackBrush.Dispose()
        bFirst = False
    End Sub

    Protected Overrides Sub Edit(ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal bounds As System.Drawing.Rectangle, ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)


        Dim gbEnableV As Boolean = True

        Dim dEnableArgs As New DataGridEnableEventArgs(rowNum, _col, gbEnableV)

        RaiseEvent CheckCellGlobal(Me, dEnableArgs)


        ' With ChangeClrOnly set, every cell is editable; otherwise the handler must leave
        ' EnableValue True.
        If _chgClrOnly Then
            MyBase.Edit(source, rowNum, bounds, [readOnly], instantText, cellIsVisible)
        ElseIf dEnableArgs.EnableValue = True Then
            MyBase.Edit(source, rowNum, bounds, [readOnly], instantText, cellIsVisible)
        End If
        If dEnableArgs.AlignRight Then
            TextBox.TextAlign = HorizontalAlignment.Right
        End If
        TextBox.Multiline = True
        ' Editing the last row refreshes the row list so that arHeights keeps in step with the
        ' grid's rows.
        If rowNum = source.Count - 1 Then GetHeightList()
    End Sub
    Private Sub GetHeightList()
        Dim ar As Array
        ' Errors are swallowed, so a failure before the new list is built leaves arHeights as it
        ' was.
        Try
            Dim mInfo As MethodInfo
            ' get_DataGridRows is the getter of a non-public DataGrid property, reached only
            ' through reflection; only rows whose type name ends in DataGridRelationshipRow are
            ' kept, and Paint reads and sets their Height.
            mInfo = dg.GetType.GetMethod("get_DataGridRows", BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.FlattenHierarchy)
            ar = mInfo.Invoke(dg, Nothing)
            arHeights = New ArrayList
            Dim o As Object
            For Each o In ar
                If o.ToString.EndsWith("DataGridRelationshipRow") Then arHeights.Add(o)
            Next

        Catch ex As Exception

        End Try
    End Sub

    Private Sub InitializeComponent()

    End Sub
End Class

''' <summary>
''' Per-cell settings a CheckCellGlobal handler fills in; the options other than EnableValue start off.
''' </summary>
Public Class DataGridEnableEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Row is the grid row being painted or edited; Column is the column's constructor index plus
    ''' one.
    ''' </summary>
    Public Row, Column As Integer
    Public EnableValue, ClrGlobal, ApplyBGClr, ApplyForeClr, ApplyFont, ShowFootnote, AlignRight As Boolean
    ''' <summary>
    ''' HTML colour strings parsed with ColorTranslator.FromHtml, read only when ApplyBGClr or
    ''' ApplyForeClr is set.
    ''' </summary>
    Public BackClr, ForeClr As String
    ''' <summary>
    ''' Assigned to the column's editing TextBox when ApplyFont is set, and it stays there
    ''' afterwards.
    ''' </summary>
    Public TextFont As Font

    Public Sub New(ByVal row As Integer, ByVal column As Integer, ByVal enableValue As Boolean)
        Me.Row = row
        Me.Column = column
        Me.EnableValue = enableValue
    End Sub
End Class
