Namespace GaltaRio.Lib.DI_LibDAL.UserSelection

    ''' <summary>
    ''' A condition on data values, for all data or for one indicator (or IUS).
    ''' </summary>
    <Serializable()> _
    Public Class DataValueFilter

        Public Property IndicatorNId As Integer
        Public Property OpertorType As OpertorType = OpertorType.None
        Public Property FromDataValue As Double
        Public Property ToDataValue As Double

        Public Sub Clear()
            OpertorType = OpertorType.None
            FromDataValue = 0
            ToDataValue = 0
        End Sub

    End Class

End Namespace
