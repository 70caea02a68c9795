' Stand-in for SpreadsheetGear (the in-memory workbook engine): the workbook, its sheets and
' colour palette, saved to and read from .xls through NPOI.
Imports System.IO

Namespace SpreadsheetGear

    Public Interface IWorkbook
        ReadOnly Property Worksheets As IWorksheets
        ReadOnly Property Sheets As ISheets
        ReadOnly Property ActiveWorksheet As IWorksheet
        ReadOnly Property FullName As String
        Property DisplayDrawingObjects As DisplayDrawingObjects
        Property Colors(ByVal index As Integer) As Color
        Sub Save()
        Sub SaveAs(ByVal filename As String, ByVal fileFormat As FileFormat)
        Sub Close()
    End Interface

    ''' <summary>How a workbook shows in a view: the sheet tabs.</summary>
    Public Interface IWorkbookWindowInfo
        Property DisplayWorkbookTabs As Boolean
    End Interface

    Friend Class Workbook
        Implements IWorkbook, IWorkbookWindowInfo

        Private ReadOnly moSheets As Worksheets
        Private msName As String = String.Empty
        Private msFullName As String = String.Empty
        Private meDisplayDrawingObjects As DisplayDrawingObjects = DisplayDrawingObjects.DisplayShapes
        Private mbDisplayWorkbookTabs As Boolean = True
        Private ReadOnly moColors As Color()

        Public Sub New()
            moSheets = New Worksheets(Me)
            moColors = XlsFile.DefaultPalette()
        End Sub

        Friend ReadOnly Property SheetList As Worksheets
            Get
                Return moSheets
            End Get
        End Property

        Friend Sub SetFullName(ByVal filename As String)
            msFullName = Path.GetFullPath(filename)
            msName = Path.GetFileName(filename)
        End Sub

        Public ReadOnly Property Worksheets As IWorksheets Implements IWorkbook.Worksheets
            Get
                Return moSheets
            End Get
        End Property

        Public ReadOnly Property Sheets As ISheets Implements IWorkbook.Sheets
            Get
                Return moSheets
            End Get
        End Property

        Public ReadOnly Property ActiveWorksheet As IWorksheet Implements IWorkbook.ActiveWorksheet
            Get
                Return moSheets.Active
            End Get
        End Property

        Public Property Name As String
            Get
                Return msName
            End Get
            Friend Set(ByVal value As String)
                msName = value
            End Set
        End Property

        ''' <summary>The full path of the file, or the plain name while the workbook is unsaved.</summary>
        Public ReadOnly Property FullName As String Implements IWorkbook.FullName
            Get
                Return If(msFullName = String.Empty, msName, msFullName)
            End Get
        End Property

        Public Property DisplayDrawingObjects As DisplayDrawingObjects Implements IWorkbook.DisplayDrawingObjects
            Get
                Return meDisplayDrawingObjects
            End Get
            Set(ByVal value As DisplayDrawingObjects)
                meDisplayDrawingObjects = value
            End Set
        End Property

        ''' <summary>The 56 palette colours, index 0 to 55.</summary>
        Public Property Colors(ByVal index As Integer) As Color Implements IWorkbook.Colors
            Get
                Return moColors(index)
            End Get
            Set(ByVal value As Color)
                moColors(index) = value
            End Set
        End Property

        Friend ReadOnly Property Palette As Color()
            Get
                Return moColors
            End Get
        End Property

        Public Property DisplayWorkbookTabs As Boolean Implements IWorkbookWindowInfo.DisplayWorkbookTabs
            Get
                Return mbDisplayWorkbookTabs
            End Get
            Set(ByVal value As Boolean)
                mbDisplayWorkbookTabs = value
            End Set
        End Property

        Public Sub Save() Implements IWorkbook.Save
            If msFullName = String.Empty Then Throw New InvalidOperationException("The workbook has no file name; use SaveAs.")
            XlsFile.Write(Me, msFullName)
        End Sub

        ''' <summary>
        ''' The file format argument is ignored in this stub: the workbook is always written as an
        ''' Excel 97-2003 .xls file, unlike SpreadsheetGear, which writes the format it is asked
        ''' for.
        ''' </summary>
        Public Sub SaveAs(ByVal filename As String, ByVal fileFormat As FileFormat) Implements IWorkbook.SaveAs
            XlsFile.Write(Me, filename)
            SetFullName(filename)
        End Sub

        ''' <summary>Closes the workbook; a view showing it shows nothing from then on.</summary>
        Public Sub Close() Implements IWorkbook.Close
            IsClosed = True
        End Sub

        Friend Property IsClosed As Boolean

    End Class

End Namespace
