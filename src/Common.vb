Imports System.Configuration

''' <summary>
''' Connection settings and helpers shared by the data-access classes and the services.
''' The connection string is Web.config's "RensaTix" entry.
''' </summary>
Public Module Common

    Public ConnectionString As String = ReadConnectionString()

    Public Const CommandTimeout As Integer = 30

    ' The outside hosts' base URLs and keys, read once: under Mono the appSettings read back empty
    ' once an HTTP request has loaded System.Net's configuration.
    Public ReadOnly TtpgApiUrl As String = ConfigurationManager.AppSettings("TtpgApiUrl")
    Public ReadOnly GeocodingApiUrl As String = ConfigurationManager.AppSettings("GeocodingApiUrl")
    Public ReadOnly DipassApiUrl As String = ConfigurationManager.AppSettings("DipassApiUrl")
    Public ReadOnly DipassApiKey As String = ConfigurationManager.AppSettings("DipassApiKey")
    Public ReadOnly OneSignalApiUrl As String = ConfigurationManager.AppSettings("OneSignalApiUrl")
    Public ReadOnly OneSignalAppId As String = ConfigurationManager.AppSettings("OneSignalAppId")
    Public ReadOnly OneSignalApiKey As String = ConfigurationManager.AppSettings("OneSignalApiKey")

    Private Function ReadConnectionString() As String
        Dim Setting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("RensaTix")
        If Setting Is Nothing Then Return ""
        Return Setting.ConnectionString
    End Function

    Public Function GetDateNow() As Date
        Return Date.Now
    End Function

    Public Function ReplaceColumnName(pTable As DataTable, pNames As List(Of SubsColName)) As DataTable
        For Each Name As SubsColName In pNames
            If pTable.Columns.Contains(Name.ColumnName) Then
                pTable.Columns(Name.ColumnName).ColumnName = Name.Heading
            End If
        Next
        Return pTable
    End Function

    ''' <summary>
    ''' Base64 of the SHA-256 of the UTF-8 text: the form Security_WebUser keeps passwords in.
    ''' </summary>
    Public Function SHAHash(pText As String) As String
        Using Sha As New System.Security.Cryptography.SHA256Managed()
            Return Convert.ToBase64String(Sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(pText)))
        End Using
    End Function

End Module
