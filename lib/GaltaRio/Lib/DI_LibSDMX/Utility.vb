Namespace GaltaRio.Lib.DI_LibSDMX

    ''' <summary>
    ''' SDMX-ML output of data view rows.
    ''' </summary>
    Public Class Utility

        ''' <summary>
        ''' Writes the rows (Indicator, Unit, Subgroup, Area, TimePeriod, Data_Value, FootNote,
        ''' IC_Name, Data_Denominator columns) as an SDMX-ML data message.
        ''' </summary>
        Public Sub GenerateDataML(ByVal dataTable As DataTable, ByVal folderPath As String, ByVal fileName As String)
            Throw New NotImplementedException("The SDMX export belongs to the data view export job.")
        End Sub

    End Class

End Namespace
