''' <summary>
''' Reads settings kept in Security_AppConfig.
''' </summary>
Public Module CommonAppConfig

    Public Function GetConfig(pConfigKey As String, pDefaultValue As String) As String
        Dim AppConfig As New Security_AppConfig(Common.ConnectionString)
        If AppConfig.GetDataByKey(pConfigKey).IsHasResult AndAlso AppConfig.Row.ConfigValue IsNot Nothing Then
            Return AppConfig.Row.ConfigValue
        End If
        Return pDefaultValue
    End Function

    ''' <summary>
    ''' The divisor that turns length x width x height (cm) into a dimensional weight (kg).
    ''' </summary>
    Public Function Get_PembagianBeratDimensi() As Decimal
        Return CDec(GetConfig("PembagianBeratDimensi", "6000"))
    End Function

End Module
