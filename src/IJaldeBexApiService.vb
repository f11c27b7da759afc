' Declares a WCF service contract with one operation that takes an API key and optional start and
' end date strings, and returns a list of JadwalPerjalanan.
Imports System.ServiceModel

<ServiceContract()>
Public Interface I_JaldeBexApiService

    <OperationContract()> Function JadwalPerjalanan(ApiKey As String, Optional StartDate As String = Nothing, Optional EndDate As String = Nothing) As System.Collections.Generic.List(Of JadwalPerjalanan)

End Interface
