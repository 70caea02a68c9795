' Stand-in for SpreadsheetGear (the in-memory workbook engine): its enumerations.
Namespace SpreadsheetGear

    ''' <summary>File formats a workbook is saved in; Excel8 is the Excel 97-2003 .xls (BIFF8).</summary>
    Public Enum FileFormat
        Excel8 = 0
    End Enum

    ''' <summary>Whether a view draws the sheet's shapes (pictures, charts, autoshapes).</summary>
    Public Enum DisplayDrawingObjects
        DisplayShapes = 0
        All = DisplayShapes
        None = 1
    End Enum

    Public Enum PageOrientation
        Portrait = 0
        Landscape = 1
    End Enum

    ''' <summary>
    ''' Printer paper codes, the same numbers as System.Drawing.Printing.PaperKind and the .xls
    ''' page setup; callers cast their stored code to this type.
    ''' </summary>
    Public Enum PaperSize
        Letter = 1
    End Enum

    Public Enum LineStyle
        None = 0
        Continuous = 1
        Dash = 2
        Dot = 3
        [Double] = 4
    End Enum

    Public Enum BorderWeight
        Hairline = 0
        Thin = 1
        Medium = 2
        Thick = 3
    End Enum

End Namespace
