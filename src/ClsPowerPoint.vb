' Embeds a hidden PowerPoint instance in a host control through user32 window calls, and
' separately matches a saved custom report against grid rows to collect data ids. LoadPowerPoint
' starts the instance, finds its frame window by a temporary caption, records and hides five
' command bars, and stores the window's first rectangle. SetParent and SetAppSize then reparent
' that window and fit it inside a control. Close reverses the steps: it saves and closes
' presentations, detaches the window, restores its rectangle and bars, quits, and ends the process
' through the stored handle. Report reads the report XML and either returns its stored ids or
' rebuilds composite keys to filter the grid.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Core
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference

Public Class clsPowerPoint

    ''' <summary>
    ''' Automation object set by LoadPowerPoint or the property, and cleared by Close after Quit.
    ''' </summary>
    Private mPPTApp As PowerPoint.Application
    ''' <summary>
    ''' Frame window handle found in LoadPowerPoint, used by every window call here and by Close to
    ''' end the process after Quit.
    ''' </summary>
    Private mptHwnd As Integer
    ''' <summary>
    ''' Rectangle recorded only on this object's first load, so Close can return the window to where
    ''' it started.
    ''' </summary>
    Private mptOriginalRect As rect
    ''' <summary>
    ''' Toolbar visibility read before LoadPowerPoint hides the bars, so Close can put each one back
    ''' as it was.
    ''' </summary>
    Private mbStandardBar As Boolean
    Private mbFormatBar As Boolean
    Private mbDrawBar As Boolean
    Private mbPictureBar As Boolean
    Private mbTaskPane As Boolean

    ''' <summary>
    ''' Handles and process ids are passed as 32-bit Integer, which is why SetAppSize converts the
    ''' control handle with ToInt32.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Private Declare Function GetWindowRect Lib "user32" (ByVal hWnd As Integer, ByRef lpRect As rect) As Integer
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Integer) As Integer
    Private Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
    Private Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer
    Private Declare Function MoveWindow Lib "user32" (ByVal hWnd As Integer, _
            ByVal X As Integer, _
            ByVal Y As Integer, _
            ByVal nWidth As Integer, _
            ByVal nHeight As Integer, _
            ByVal bRepaint As Integer) As Integer

    'Windows API library functions and constant declarations
    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
    Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As Integer, ByRef lpdwProcessId As Integer) As Integer
    Private Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, _
                                                         ByVal bInheritHandle As Integer, _
                                                         ByVal dwProcessId As Integer) As Integer
    Private Declare Function TerminateProcess Lib "kernel32" (ByVal hProcess As Integer, _
                                                             ByVal uExitCode As Integer) As Integer
    Private Const ERROR_SUCCESS As Short = 0
    ''' <summary>
    ''' Indices for GetSystemMetrics: frame width, frame height and caption height in pixels.
    ''' </summary>
    Private Const SM_CXFRAME As Short = 32
    Private Const SM_CYFRAME As Short = 33
    Private Const SM_CYCAPTION As Short = 4
    ' Mask value for MENUITEMINFO... individual fields are specified
    Const MIIM_STATE As Integer = &H1
    Const MIIM_ID As Integer = &H2
    Const WM_CLOSE As Short = &H10

    ''' <summary>
    ''' The call inside takes two arguments, so it resolves to the user32 declaration rather than
    ''' recursing into this one-argument wrapper.
    ''' </summary>
    Public Sub SetParent(ByVal Ptr As Integer)
        On Error Resume Next ' user32 is not there off Windows, where no PowerPoint window is embedded.
        SetParent(mptHwnd, Ptr)

    End Sub
    ''' <summary>
    ''' Sizes the reparented window so its frame falls outside the control's visible area. With a
    ''' frame metric of 4 and an 800-pixel-wide control, DeltaX is -4 and nWidth is 800 + 8 = 808,
    ''' so the window starts 4 pixels left of the edge and overhangs by 4 on each side. Only width
    ''' and height come from GetWindowRect, so its screen origin does not matter.
    ''' </summary>
    Public Sub SetAppSize(ByRef fraApp As Control, ByRef blnShowCaption As Boolean, ByRef blnShowStatusBar As Boolean)
        On Error Resume Next ' user32, as in SetParent.
        Dim lpRect As rect
        Dim DeltaX As Integer
        Dim DeltaY As Integer
        Dim nWidth As Integer
        Dim nHeight As Integer

        'get application dimansions
        GetWindowRect(fraApp.Handle.ToInt32(), lpRect)

        'Adjust the screen coordinates to account the frame of the window.
        DeltaX = 0 - GetSystemMetrics(SM_CXFRAME)
        DeltaY = 0 - GetSystemMetrics(SM_CYFRAME)

        'adjust the size of the borders
        nWidth = lpRect.Right_Renamed - lpRect.Left_Renamed - DeltaX * 2
        nHeight = lpRect.Bottom - lpRect.Top - DeltaY * 2

        'adjust the size for the caption
        If Not blnShowCaption Then
            'adjust the size for the caption
            DeltaY = DeltaY - GetSystemMetrics(SM_CYCAPTION)
            nHeight = nHeight + GetSystemMetrics(SM_CYCAPTION)
        End If
        If Not blnShowStatusBar Then
            ' Growing the height again by the caption metric extends the bottom past the control,
            ' hiding the status bar below its edge.
            nHeight = nHeight + GetSystemMetrics(SM_CYCAPTION)
        End If

        'Move the application to the frame
        MoveWindow(mptHwnd, DeltaX, DeltaY, nWidth, nHeight, -1)

    End Sub
    Public Sub New(Optional ByRef XlAppVisible As Boolean = True)
    End Sub

    Public Property PowerPointApp() As PowerPoint.Application
        Get
            Return mPPTApp
        End Get
        Set(ByVal Value As PowerPoint.Application)
            mPPTApp = Value
        End Set
    End Property

    Public Sub LoadPowerPoint()
        ' Static local of an instance method, so the original rectangle is taken once per object
        ' and later reloads keep it.
        Static gbPPTLoadedPreviously As Boolean
        On Error Resume Next 'Handle meaningless errors while starting PowerPoint
        'create the instance 

        mPPTApp = Nothing
        ' Under Resume Next a failed creation leaves Nothing, so the loop keeps retrying with no
        ' limit until an instance is created.
        Do
            mPPTApp = CreateObject("PowerPoint.Application")
        Loop Until Not (mPPTApp Is Nothing)

        With mPPTApp
            Dim iVersion As Integer = CInt(mPPTApp.Version)
            .Visible = False
            ' FindWindow matches both class name and exact title, so a unique caption picks this
            ' instance's window over any other PowerPoint window.
            .Caption = "besuretofindthisinstance"

            ' Versions 9, 11 and 12 have their own frame class name; every other version falls to
            ' the PP10 class.
            Select Case iVersion
                Case 11
                    mptHwnd = FindWindow("PP11FrameClass", mPPTApp.Caption)

                Case 12
                    mptHwnd = FindWindow("PP12FrameClass", mPPTApp.Caption)

                Case 9
                    mptHwnd = FindWindow("PP9FrameClass", mPPTApp.Caption)

                Case Else
                    mptHwnd = FindWindow("PP10FrameClass", mPPTApp.Caption)
            End Select

            ' The caption is put back only after the handle has been found.
            .Caption = "Microsoft PowerPoint"

            'remember the visibility state of the tool bars
            mbStandardBar = .CommandBars("Standard").Visible
            mbFormatBar = .CommandBars("Formatting").Visible
            mbDrawBar = .CommandBars("Drawing").Visible
            mbPictureBar = .CommandBars("Picture").Visible
            mbTaskPane = .CommandBars("Task Pane").Visible

            .CommandBars("Standard").Visible = False
            .CommandBars("Formatting").Visible = False
            .CommandBars("Drawing").Visible = False
            .CommandBars("Picture").Visible = False
            .CommandBars("Task Pane").Visible = False


            .WindowState = PowerPoint.PpWindowState.ppWindowMaximized
        End With


        'get the original coordinates of the child Microsoft PowerPoint application

        If gbPPTLoadedPreviously = False Then
            ' Taken after maximizing, so Close restores the maximized rectangle.
            GetWindowRect(mptHwnd, mptOriginalRect)
            gbPPTLoadedPreviously = True
        End If

        SetForegroundWindow(mptHwnd)


    End Sub
    'Kill the PowerPoint process.
    Private Sub Terminate_PowerPoint(ByRef mptHandel As Integer)

        ' Resolves the process from the window handle, opens it with the given access mask and
        ' ends it; a zero process handle means OpenProcess failed, so nothing is terminated or
        ' closed.
        Dim hProcess As Integer
        Dim ReturnValue As Integer
        Dim hProcessID As Integer

        'Get process identifier for window
        ReturnValue = GetWindowThreadProcessId(mptHandel, hProcessID)

        'Open the process
        hProcess = OpenProcess(&H1F03FF, 0, hProcessID)

        If hProcess Then
            ReturnValue = TerminateProcess(hProcess, 0)
            CloseHandle(hProcess)
        End If
    End Sub
    Public Sub Close()
        ' Error 424 leaves the sub without the remaining steps; every other error resumes at the
        ' statement after the one that failed.
        On Error GoTo ErrHandler
        Dim oPresentation As PowerPoint.Presentation
        For Each oPresentation In mPPTApp.Presentations
            ' Saving before closing writes changes directly instead of leaving PowerPoint to
            ' prompt for them.
            oPresentation.Save()
            oPresentation.Close()
        Next


        mPPTApp.Visible = MsoTriState.msoFalse
        ' Detaching first makes MoveWindow work in screen coordinates again, matching how the
        ' stored rectangle was read.
        SetParent(mptHwnd, 0)

        MoveWindow(mptHwnd, mptOriginalRect.Left_Renamed, mptOriginalRect.Top, mptOriginalRect.Right_Renamed - mptOriginalRect.Left_Renamed, mptOriginalRect.Bottom - mptOriginalRect.Top, -1)

        With mPPTApp
            .CommandBars("Standard").Visible = mbStandardBar
            .CommandBars("Formatting").Visible = mbFormatBar
            .CommandBars("Drawing").Visible = mbDrawBar
            .CommandBars("Picture").Visible = mbPictureBar
            .CommandBars("Task Pane").Visible = mbTaskPane
        End With


        'close the powerpoint
        mPPTApp.DisplayAlerts = PowerPoint.PpAlertLevel.ppAlertsNone
        mPPTApp.Quit()

        mPPTApp = Nothing

        ' The handle outlives Quit, so the process is ended by id even if Quit leaves it running.
        Terminate_PowerPoint(mptHwnd)
        Exit Sub
ErrHandler:
        If Err.Number = 424 Then
        Else
            Resume Next
        End If
    End Sub

    ''' <summary>
    ''' Field order must stay left, top, right, bottom, because GetWindowRect fills the structure by
    ''' position.
    ''' </summary>
    Private Structure rect
        Dim Left_Renamed As Integer
        Dim Top As Integer
        Dim Right_Renamed As Integer
        Dim Bottom As Integer
    End Structure

    Private Structure POINTAPI
        Dim X As Integer
        Dim Y As Integer
    End Structure
End Class


Public Class Report


    Public Enum ReportType
        Standard = 0
        CAP = 1
        MDG = 2
    End Enum

    Public Shared Function GetDataNIdsFromCustomReport(ByVal reportFilePath As String, ByRef userPreference As UserPreference, _
                                                       ByRef gridData As DataTable) As String
        Dim retvalue As String = ""
        Dim dbFileName As String = ""
        Dim dataSetName As String = ""
        Dim dbCnName As String = ""
        Dim dbSource As String = ""
        Dim dTable As DataTable
        Dim iusGIds As String = ""

        'hashtables to store iuts of report & grid data
        Dim iusNIdsHT As New Hashtable
        Dim iusHTInReportData As New Hashtable
        'strings to store iusnids
        Dim iusinReportData As String = ""
        Dim sSB As System.Text.StringBuilder

        Dim rptDataSet As DataSet = New DataSet
        rptDataSet.ReadXml(reportFilePath)

        'Get file ,dataset,dbsource,dbname from custom report 
        dbFileName = rptDataSet.Tables("DataBaseInfo").Rows(0).Item("Filename").ToString.ToLower
        dataSetName = rptDataSet.Tables("DataBaseInfo").Rows(0).Item("SelectedDBName").ToString.ToLower
        dbCnName = rptDataSet.Tables("DataBaseInfo").Rows(0).Item("ConnectionName").ToString.ToLower
        dbSource = rptDataSet.Tables("DataBaseInfo").Rows(0).Item("Dbsource").ToString.ToLower

        'If Database is same then use Data nids from SelectData table otherwise Convert IUS to nids
        If dbFileName = userPreference.Database.SelectedConnectionDetail.DbName.ToLower AndAlso _
           dataSetName = userPreference.Database.SelectedDatasetName.ToLower AndAlso _
           dbCnName = userPreference.Database.SelectedConnectionName.ToLower AndAlso _
           dbSource = userPreference.Database.SelectedConnectionDetail.ServerName.ToLower Then
            'Check Selected data table contains Dta Nids
            If rptDataSet.Tables.Contains("SelectedData") Then
                ' The first SelectedData row's DataNids string is returned exactly as saved.
                retvalue = rptDataSet.Tables("SelectedData").Rows(0).Item("DataNids").ToString
            Else
                retvalue = ""
            End If
        Else
            'Generate iusnid & pass as IC_Name
            If rptDataSet.Tables.Contains("IUSTimeperiodSource") Then
                dTable = rptDataSet.Tables("IUSTimeperiodSource")
                'Keep IUSNIds in Hashtable to avoid refetching again.
                For intRowIterator As Integer = 0 To dTable.Rows.Count - 1
                    ' Builds a quoted GID triple: indicator "a'b", unit "U", subgroup "S" gives
                    ' "'a''b_{#}_U_{#}_S'".
                    iusGIds = "'" & QuoteLiteralText(dTable.Rows(intRowIterator).Item("IndicatorGID")) & "_{#}_" & QuoteLiteralText(dTable.Rows(intRowIterator).Item("UnitGID")) & _
                    "_{#}_" & QuoteLiteralText(dTable.Rows(intRowIterator).Item("SubgroupGID")) & "'"
                    ' Caches one lookup per distinct triple, so repeated rows for the same
                    ' indicator, unit and subgroup query only once.
                    If Not iusNIdsHT.ContainsKey(iusGIds) Then iusNIdsHT.Add(iusGIds, GetIUSNIds(iusGIds))

                    ' Key of lookup result, time period, area and source: "42", "T1", "A1", "X"
                    ' gives "42_T1_A1_X"; duplicate keys are stored once.
                    iusinReportData = iusNIdsHT.Item(iusGIds) & "_" & dTable.Rows(intRowIterator).Item("Timeperiod") & _
                                        "_" & dTable.Rows(intRowIterator).Item("AreaId") & _
                                        "_" & dTable.Rows(intRowIterator).Item("Source")

                    If Not iusHTInReportData.ContainsKey(iusinReportData) Then iusHTInReportData.Add(iusinReportData, "")
                Next
                'Start getting DataNid from grid table            
                sSB = New System.Text.StringBuilder("", 5 * rptDataSet.Tables("IUSTimeperiodSource").Rows.Count)
                dTable = gridData
                For intRowIterator As Integer = 0 To dTable.Rows.Count - 1
                    ' The grid key uses IC_Name in the source position, so a grid row matches only
                    ' when its IUSNId equals the entire lookup string for that triple.
                    iusinReportData = dTable.Rows(intRowIterator).Item("IUSNId") & "_" & dTable.Rows(intRowIterator).Item("TimePeriod") _
                                    & "_" & dTable.Rows(intRowIterator).Item("Area_ID") & "_" & dTable.Rows(intRowIterator).Item("IC_Name")
                    If iusHTInReportData.ContainsKey(iusinReportData) Then
                        ' Every matching row adds its id plus a trailing comma, e.g. "7,9,";
                        ' repeated matching grid rows add their ids again.
                        sSB.Append(dTable.Rows(intRowIterator).Item("Data_NId") & ",")
                    End If
                Next
                retvalue = sSB.ToString
            Else
                retvalue = ""
            End If
        End If
        ' Empty when the needed table is missing or no grid row matches.
        Return retvalue
    End Function

    ''' <summary>
    ''' Returns "" for Nothing or DBNull; otherwise doubles single quotes so the text can sit inside
    ''' a quoted SQL literal.
    ''' </summary>
    Private Shared Function QuoteLiteralText(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return value.ToString().Replace("'", "''")
    End Function

    Private Shared Function GetIUSNIds(ByVal iusGIds As String) As String
        Dim retValue As String = ""
        Dim tDv As DataView

        iusGIds = iusGIds.Replace("{[#]}", ",")

        ' Runs the IUS query built for the connection's server type and takes the default view of
        ' the returned table.
        tDv = goDIConnection.ExecuteDataTable(goDIQueries.IUS.GetIUSNIds(iusGIds, goDIConnection.ConnectionStringParameters.ServerType)).DefaultView

        If Not IsNothing(tDv) Then
            ' Joins the IUSNId values with commas and no trailing comma; an empty result stays "".
            For intItr As Integer = 0 To tDv.Count - 1
                If retValue = "" Then
                    retValue = tDv.Item(intItr).Item("IUSNId")
                Else
                    retValue = retValue & "," & tDv.Item(intItr).Item("IUSNId")
                End If
            Next intItr
        End If
        Return retValue
    End Function

End Class
