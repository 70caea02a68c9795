Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table

    ''' <summary>Page orientation of a table or graph presentation.</summary>
    Public Enum Orientation
        Portrait = 0
        Landscape = 1
    End Enum

    ''' <summary>What a presentation is generated for: a workbook saved in the gallery, or a bare .xls.</summary>
    Public Enum PresentationOutputType
        XLS = 0
        ExcelSpreadsheet = 0
        PRESENTATION_SAVED = 1
    End Enum

    ''' <summary>Aggregate functions of the group-by rows of a table.</summary>
    Public Enum AggregateType
        AS_SUM = 0
        AS_COUNT = 1
        AS_AVG = 2
        AS_MIN = 3
        AS_MAX = 4
    End Enum

End Namespace
