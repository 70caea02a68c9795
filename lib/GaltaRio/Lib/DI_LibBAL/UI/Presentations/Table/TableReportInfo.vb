Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.UserSelection

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table

    ''' <summary>The report layout kept with a table presentation saved as a standard report.</summary>
    Public Class TableReportInfo

        Public Property ReportFileName As String = String.Empty
        Public Property ReportCategory As String = String.Empty
        Public Property ReportDescription As String = String.Empty
        Public Property AreaSelection As New AreaSelection()
        Public Property TimePeriodSelection As New TimePeriodSelection()
        Public Property SourceSelection As New SourceSelection()
        Public Property LevelFormat As New AreaLevelFormats()

    End Class

    ''' <summary>The areas of a report: a primary level and the levels below it whose data is included.</summary>
    Public Class AreaSelection

        Public Property PrimaryAreaLevel As String = String.Empty

        ''' <summary>Comma list of the included area levels.</summary>
        Public Property SecondryAreaLevels As String = String.Empty

        ''' <summary>Adds to the selection the areas below the given ones that stand at the included levels.</summary>
        Public Sub GetSubNationals(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal userSelection As UserSelection, ByVal areaNIds As String, ByVal areaLevels As String)
            Throw New NotImplementedException()
        End Sub

    End Class

    ''' <summary>The time periods of a report: the most recent data, or a From..To range, less the excluded periods.</summary>
    Public Class TimePeriodSelection

        Public Property MRD As Boolean = True
        Public Property FromTimePeriod As String = String.Empty
        Public Property ToTimePeriod As String = String.Empty
        Public Property IsToMRD As Boolean

        ''' <summary>Comma list of time periods left out.</summary>
        Public Property ExcludeTimePeriods As String = String.Empty

        ''' <summary>The NIds of the periods from FromTimePeriod to ToTimePeriod (the latest when IsToMRD), or "-1".</summary>
        Public Function UpdateTimePeriods(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal userSelection As UserSelection) As String
            Throw New NotImplementedException()
        End Function

        Public Sub ExcludeTimePeriodsFromUserSelection(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal userSelection As UserSelection)
            Throw New NotImplementedException()
        End Sub

    End Class

    Public Class SourceSelection

        Public Property UseRecommendedSources As Boolean = True

    End Class

End Namespace
