Imports System.Configuration

Namespace GaltaRio.Lib.DI_LibBAL.Utility

    ''' <summary>
    ''' Stand-in for the client of the online "di Worldwide" registration service, which cannot be
    ''' reached from here. It registers nobody and keeps nothing: registration gives no user id,
    ''' user details are empty and status reports are dropped; the countries offered are those this
    ''' machine's culture data knows. The service
    ''' address is the DIWorldwideUrl setting of the program's configuration file (it points at
    ''' this machine); DICommon.CheckInternetConnectivity tests it.
    ''' </summary>
    Public Class DIWorldwide

        Private Const SERVICE_ADDRESS_SETTING As String = "DIWorldwideUrl"

        ''' <summary>
        ''' Address of the service from the configuration file, or Nothing when none is set.
        ''' </summary>
        Public Shared ReadOnly Property ServiceAddress() As Uri
            Get
                Dim sAddress As String = ConfigurationManager.AppSettings(SERVICE_ADDRESS_SETTING)
                Dim oAddress As Uri = Nothing
                If Not String.IsNullOrEmpty(sAddress) AndAlso Uri.TryCreate(sAddress, UriKind.Absolute, oAddress) Then
                    Return oAddress
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Registers nobody: the returned user id is empty.
        ''' </summary>
        Public Shared Function RegisterUser(ByVal firstName As String, ByVal lastName As String, ByVal email As String, ByVal phone As String, ByVal organization As String, ByVal country As String) As String
            Return String.Empty
        End Function

        Public Shared Sub UpdateUser(ByVal userGId As String, ByVal firstName As String, ByVal lastName As String, ByVal email As String, ByVal organization As String, ByVal country As String)
        End Sub

        ''' <summary>
        ''' Countries (those of the machine's culture data), by name: Country_NId, Country_Name.
        ''' </summary>
        Public Shared Function GetCountryList() As DataTable
            Dim dtCountries As New DataTable("Country")
            dtCountries.Columns.Add("Country_NId", GetType(Integer))
            dtCountries.Columns.Add("Country_Name", GetType(String))
            For Each oCulture As Globalization.CultureInfo In Globalization.CultureInfo.GetCultures(Globalization.CultureTypes.SpecificCultures)
                Dim oRegion As Globalization.RegionInfo
                Try
                    oRegion = New Globalization.RegionInfo(oCulture.Name)
                Catch ex As ArgumentException
                    Continue For
                End Try
                If dtCountries.Select("Country_NId = " & oRegion.GeoId).Length = 0 Then dtCountries.Rows.Add(oRegion.GeoId, oRegion.EnglishName)
            Next
            dtCountries.DefaultView.Sort = "Country_Name"
            Return dtCountries.DefaultView.ToTable()
        End Function

        ''' <summary>
        ''' Details of a registered user (none here): FirstName, LastName, Email, Organization,
        ''' Country_Name.
        ''' </summary>
        Public Shared Function GetDIWorldwideUser(ByVal userGId As String) As DataTable
            Dim dtUser As New DataTable("User")
            For Each sColumn As String In New String() {"FirstName", "LastName", "Email", "Organization", "Country_Name"}
                dtUser.Columns.Add(sColumn, GetType(String))
            Next
            Return dtUser
        End Function

        Public Shared Sub SetUserAdaptationInfo(ByVal userGId As String, ByVal adaptationName As String, ByVal adaptationVersion As String)
        End Sub

        Public Shared Sub SetWorldwideUserStatus(ByVal online As Boolean, ByVal userGId As String)
        End Sub

    End Class

End Namespace
