Imports System.Runtime.InteropServices

Namespace GaltaRio.Lib.DI_LibExcel

    ''' <summary>
    ''' The Excel program embedded in the main window when the "show Excel" option is on. Excel is
    ''' driven late-bound through ExcelApp (the object CreateObject("Excel.Application") gives),
    ''' so whatever answers to that name does the work. Its window is placed inside a panel of the
    ''' program on Windows.
    ''' </summary>
    Public Class clsExcel

        ''' <summary>
        ''' Kind of presentation a workbook holds; the numbers equal those of
        ''' Presentation.PresentationType for table, graph and map.
        ''' </summary>
        Public Enum PresentationType
            Table = 0
            Graph = 1
            Chart = 1
            Map = 2
        End Enum

        Public Event ExcelWorkBookClose()
        Public Event ExcelWorkBookOpen()

        Private Shared moInstance As clsExcel
        Private moExcelApp As Object
        Private miParentHandle As Integer

        <DllImport("user32.dll", EntryPoint:="SetParent")>
        Private Shared Function NativeSetParent(ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As IntPtr
        End Function

        <DllImport("user32.dll", EntryPoint:="SetForegroundWindow")>
        Private Shared Function NativeSetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
        End Function

        <DllImport("user32.dll", EntryPoint:="MoveWindow")>
        Private Shared Function NativeMoveWindow(ByVal hWnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal repaint As Boolean) As Boolean
        End Function

        Private Sub New()
            moExcelApp = CreateObject("Excel.Application")
        End Sub

        ''' <summary>
        ''' The running Excel, started when there is none.
        ''' </summary>
        Public Shared Function GetInstance() As clsExcel
            If moInstance Is Nothing OrElse moInstance.moExcelApp Is Nothing Then
                moInstance = New clsExcel
            End If
            Return moInstance
        End Function

        ''' <summary>
        ''' Excel's Application object (late-bound).
        ''' </summary>
        Public ReadOnly Property ExcelApp() As Object
            Get
                Return moExcelApp
            End Get
        End Property

        Private Shared ReadOnly Property IsWindows() As Boolean
            Get
                Return Environment.OSVersion.Platform = PlatformID.Win32NT
            End Get
        End Property

        Private ReadOnly Property ExcelWindow() As IntPtr
            Get
                Return New IntPtr(CInt(moExcelApp.Hwnd))
            End Get
        End Property

#Region " Window "

        ''' <summary>
        ''' Places Excel's window inside the window with the given handle.
        ''' </summary>
        Public Sub SetParent(ByVal parentHandle As Integer)
            miParentHandle = parentHandle
            If IsWindows AndAlso moExcelApp IsNot Nothing Then
                NativeSetParent(ExcelWindow, New IntPtr(parentHandle))
            End If
        End Sub

        ''' <summary>
        ''' Fits Excel's window to a control, with or without its caption and status bar.
        ''' </summary>
        Public Sub SetAppSize(ByVal hostControl As Control, Optional ByVal showCaption As Boolean = False, Optional ByVal showStatusBar As Boolean = False)
            If moExcelApp Is Nothing OrElse hostControl Is Nothing Then Return
            moExcelApp.DisplayStatusBar = showStatusBar
            If IsWindows Then
                Dim iTop As Integer = 0
                If Not showCaption Then iTop = -SystemInformation.CaptionHeight
                NativeMoveWindow(ExcelWindow, 0, iTop, hostControl.ClientSize.Width, hostControl.ClientSize.Height - iTop, True)
            End If
            moExcelApp.Visible = True
        End Sub

        Public Sub SetExcelToForeground()
            If moExcelApp Is Nothing Then Return
            moExcelApp.Visible = True
            If IsWindows Then NativeSetForegroundWindow(ExcelWindow)
        End Sub

#End Region

#Region " Workbooks "

        ''' <summary>
        ''' Closes every open workbook without saving.
        ''' </summary>
        Public Sub CloseWorkbook()
            If moExcelApp Is Nothing Then Return
            Dim oWorkbooks As Object = moExcelApp.Workbooks
            Dim iCount As Integer = CInt(oWorkbooks.Count)
            For i As Integer = iCount To 1 Step -1
                oWorkbooks(i).Close(False)
            Next
            If iCount > 0 Then RaiseEvent ExcelWorkBookClose()
        End Sub

        ''' <summary>
        ''' Closes the workbooks, hides Excel and hands its window back to the given parent.
        ''' </summary>
        Public Sub CloseExcelApplication(ByVal parentHandle As Integer)
            If moExcelApp Is Nothing Then Return
            CloseWorkbook()
            moExcelApp.Visible = False
            SetParent(parentHandle)
        End Sub

        Public Sub CloseExcelApplication(ByVal parentHandle As IntPtr)
            CloseExcelApplication(parentHandle.ToInt32())
        End Sub

        ''' <summary>
        ''' Closes the workbooks and ends Excel.
        ''' </summary>
        Public Sub Close()
            If moExcelApp Is Nothing Then Return
            Try
                CloseWorkbook()
                moExcelApp.Quit()
            Finally
                moExcelApp = Nothing
                If moInstance Is Me Then moInstance = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Opens a workbook in Excel and reports it.
        ''' </summary>
        Friend Function OpenWorkbook(ByVal workbookPath As String) As Object
            Dim oWorkbook As Object = moExcelApp.Workbooks.Open(workbookPath)
            RaiseEvent ExcelWorkBookOpen()
            Return oWorkbook
        End Function

#End Region

#Region " Charts and images (Excel display only) "

        ''' <summary>
        ''' Picture of the first chart of a saved graph workbook, exported by Excel.
        ''' </summary>
        Public Shared Function GetExcelGraphImage(ByVal excel As clsExcel, ByVal workbookPath As String, Optional ByVal width As Integer = 0, Optional ByVal height As Integer = 0) As Image
            Dim oWorkbook As Object = excel.OpenWorkbook(workbookPath)
            Dim sImagePath As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".png")
            Try
                Dim oChart As Object
                If CInt(oWorkbook.Charts.Count) > 0 Then
                    oChart = oWorkbook.Charts(1)
                Else
                    oChart = oWorkbook.ActiveSheet.ChartObjects(1).Chart
                End If
                oChart.Export(sImagePath, "PNG")
                Dim oImage As Image
                Using oFile As Image = Image.FromFile(sImagePath)
                    If width > 0 AndAlso height > 0 Then
                        oImage = New Bitmap(oFile, width, height)
                    Else
                        oImage = New Bitmap(oFile)
                    End If
                End Using
                Return oImage
            Finally
                oWorkbook.Close(False)
                If IO.File.Exists(sImagePath) Then IO.File.Delete(sImagePath)
            End Try
        End Function

        ''' <summary>
        ''' Picture of a saved presentation workbook for gallery thumbnails, imageSize big and
        ''' encoded in imageFormat (so that saving it without a format writes that format): the
        ''' table sheet of a table, the chart of a graph, the first picture of a map.
        ''' </summary>
        Public Shared Function GetPresentationImage(ByVal workbookPath As String, ByVal presentationType As PresentationType, ByVal imageFormat As System.Drawing.Imaging.ImageFormat, ByVal imageSize As Size) As Image
            Dim oImage As Image
            Select Case presentationType
                Case PresentationType.Table
                    oImage = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.TablePresentation.GetTableImage(workbookPath, imageSize)
                Case PresentationType.Graph
                    Dim oGraph As New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph.GraphPresentation()
                    oGraph.Width = imageSize.Width
                    oGraph.Height = imageSize.Height
                    oImage = oGraph.GenerateGraphImage(workbookPath)
                Case Else
                    Dim oWorkbook As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(workbookPath)
                    Try
                        oImage = oWorkbook.Worksheets(0).Shapes(0).GetImage(imageSize.Width, imageSize.Height)
                    Finally
                        oWorkbook.Close()
                    End Try
            End Select
            Dim oStream As New IO.MemoryStream()
            Using oImage
                oImage.Save(oStream, imageFormat)
            End Using
            Return Image.FromStream(oStream)
        End Function

        Public Shared Function GetPresentationImage(ByVal excel As clsExcel, ByVal workbookPath As String, ByVal presentationType As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType, ByVal imageFormat As System.Drawing.Imaging.ImageFormat, ByVal imageSize As Size) As Image
            Return GetPresentationImage(workbookPath, CType(presentationType, PresentationType), imageFormat, imageSize)
        End Function

        Public Shared Sub DefineChartRange(ByVal excel As clsExcel, ByVal workbookPath As String, ByVal chartType As Integer, ByVal title As String, ByVal subtitle As String, ByVal firstRow As Integer, ByVal rowCount As Integer, ByVal chartSheetName As String, ByVal sourcePath As String)
            excel.DefineChartRange(workbookPath, chartType, title, subtitle, firstRow, rowCount, chartSheetName, sourcePath)
        End Sub

        Public Sub DefineChartRange(ByVal workbookPath As String, ByVal chartType As Integer, ByVal title As String, ByVal subtitle As String, ByVal firstRow As Integer, ByVal rowCount As Integer, ByVal chartSheetName As String, ByVal sourcePath As String)
            Throw New NotImplementedException("Excel charts belong to the graph wizard's Excel display.")
        End Sub

        Public Shared Sub ExcelChartFormatting(ByVal excel As clsExcel, ByVal graphPresentation As Object, ByVal applyTemplate As Boolean, ByVal chartType As Integer)
            excel.ExcelChartFormatting(graphPresentation, applyTemplate, chartType)
        End Sub

        Public Sub ExcelChartFormatting(ByVal graphPresentation As Object, ByVal applyTemplate As Boolean, ByVal chartType As Integer)
            Throw New NotImplementedException("Excel charts belong to the graph wizard's Excel display.")
        End Sub

        Public Shared Sub LoadTemplate(ByVal excel As clsExcel, ByVal templateFolder As String, ByVal workbookPath As String)
            excel.LoadTemplate(templateFolder, workbookPath)
        End Sub

        Public Sub LoadTemplate(ByVal templateFolder As String, ByVal workbookPath As String)
            Throw New NotImplementedException("Excel charts belong to the graph wizard's Excel display.")
        End Sub

        Public Shared Sub SaveTemplate(ByVal excel As clsExcel, ByVal templateFolder As String, ByVal workbookPath As String)
            Throw New NotImplementedException("Excel charts belong to the graph wizard's Excel display.")
        End Sub

        Public Shared Sub LegendFormatting(ByVal excel As clsExcel, ByVal graphPresentation As Object)
            excel.LegendFormatting(graphPresentation)
        End Sub

        Public Sub LegendFormatting(ByVal graphPresentation As Object)
            Throw New NotImplementedException("Excel charts belong to the graph wizard's Excel display.")
        End Sub

        Public Shared Sub SetLegendColor(ByVal excel As clsExcel, ByVal chartType As Integer)
            excel.SetLegendColor(chartType)
        End Sub

        Public Sub SetLegendColor(ByVal chartType As Integer)
            Throw New NotImplementedException("Excel charts belong to the graph wizard's Excel display.")
        End Sub

        Public Shared Sub SetSeriesColor(ByVal excel As clsExcel)
            Throw New NotImplementedException("Excel charts belong to the graph wizard's Excel display.")
        End Sub

        Public Shared Sub PieChartColor(ByVal excel As clsExcel, ByVal chartType As Integer)
            Throw New NotImplementedException("Excel charts belong to the graph wizard's Excel display.")
        End Sub

#End Region

    End Class

End Namespace
