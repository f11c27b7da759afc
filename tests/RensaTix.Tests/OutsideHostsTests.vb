Imports RensaTix.OutsideHosts

''' <summary>
''' The jobs that call outside hosts, against the stand-in in stubs/OutsideHosts on the port the
''' test App.config points the settings at.
''' </summary>
Public Class OutsideHostsTests

    Private Shared Function StartHosts() As OutsideHostsServer
        Dim url As New Uri(Configuration.ConfigurationManager.AppSettings("GeocodingApiUrl"))
        Dim server As New OutsideHostsServer(url.Port)
        server.Start()
        Return server
    End Function

    <Fact>
    Public Sub AbsensiDriverStoresTheAddressTheGeocoderAnswered()
        Dim hosts As OutsideHostsServer = StartHosts()
        Try
            Using db As New TestDb("DRV01", "DRIVER")
                db.Config("AbsensiDriverImageUrl", db.Folder & "/")
                Dim r = New Service1().AbsensiDriver(New AbsensiDriver With {.Code = TestDb.Code, .UserId = "u1", .Authentication = TestDb.Auth, .Latitude = "-6.2", .Longitude = "106.9", .ImageBase64String = ""})
                Assert.Equal(CommonCode._Success, r.Result)
                Assert.Equal("Jl. Lintang -6.2 Bujur 106.9", db.Scalar("SELECT Address FROM Security_AbsensiDriver WHERE KodeAbsen = @p0", r.Message))
                Assert.Contains(hosts.Received, Function(x) x("path") = "/maps/api/geocode/xml" AndAlso x("query").Contains("-6.2"))
            End Using
        Finally
            hosts.Stop()
        End Try
    End Sub

End Class
