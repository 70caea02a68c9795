' Stand-in for SpreadsheetGear (the in-memory workbook engine): a worksheet's print settings.
Namespace SpreadsheetGear

    Public Interface IPageSetup
        Property Orientation As PageOrientation
        Property PaperSize As PaperSize
        ''' <summary>True prints the sheet scaled to one page.</summary>
        Property FitToPages As Boolean
    End Interface

    Friend Class PageSetup
        Implements IPageSetup

        Public Property Orientation As PageOrientation Implements IPageSetup.Orientation
        Public Property PaperSize As PaperSize = PaperSize.Letter Implements IPageSetup.PaperSize
        Public Property FitToPages As Boolean Implements IPageSetup.FitToPages
    End Class

End Namespace
