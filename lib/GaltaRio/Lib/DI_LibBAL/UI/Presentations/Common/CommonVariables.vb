Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common

    Public Class CommonVariables

        ''' <summary>Chart types of the graph preference, numbered as Excel's XlChartType.</summary>
        Public Enum GraphType
            xlLine = 4
            xlPie = 5
            xlColumnClustered = 51
            xlBarClustered = 57
            xlRadar = -4151
        End Enum

    End Class

End Namespace
