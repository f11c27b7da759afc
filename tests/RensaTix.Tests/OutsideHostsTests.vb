Imports RensaTix.OutsideHosts

''' <summary>
''' The jobs that call outside hosts, against the stand-in in stubs/OutsideHosts on the port the
''' test App.config points the settings at.
''' </summary>
Public Class OutsideHostsTests

    ''' <summary>
    ''' Shared so that all tests in the class reuse one server, created on first use.
    ''' </summary>
    Private Shared Server As OutsideHostsServer

    ' One stand-in for the run, on the port of the settings; each test starts with an empty log.
    Private Shared Function StartHosts() As OutsideHostsServer
        If Server Is Nothing Then
            ' Only the geocoding setting's port is read. Start runs once, right after
            ' construction.
            Server = New OutsideHostsServer(New Uri(Common.GeocodingApiUrl).Port)
            Server.Start()
        End If
        Server.Received.Clear()
        Return Server
    End Function

    <Fact>
    Public Sub AbsensiDriverStoresTheAddressTheGeocoderAnswered()
        Dim hosts As OutsideHostsServer = StartHosts()
        Using db As New TestDb("DRV01", "DRIVER")
            db.Config("AbsensiDriverImageUrl", db.Folder & "/")
            ' An empty image string still succeeds. The returned Message holds the new KodeAbsen,
            ' used in the lookup below.
            Dim r = New Service1().AbsensiDriver(New AbsensiDriver With {.Code = TestDb.Code, .UserId = "u1", .Authentication = TestDb.Auth, .Latitude = "-6.2", .Longitude = "106.9", .ImageBase64String = ""})
            Assert.Equal(CommonCode._Success, r.Result)
            ' The stored Address is exactly the text the geocoder answered for these coordinates.
            Assert.Equal("Jl. Lintang -6.2 Bujur 106.9", db.Scalar("SELECT Address FROM Security_AbsensiDriver WHERE KodeAbsen = @p0", r.Message))
            ' Each received entry is looked up by the keys "path", "query", "body" and "key".
            Assert.Contains(hosts.Received, Function(x) x("path") = "/maps/api/geocode/xml" AndAlso x("query").Contains("-6.2"))
        End Using
    End Sub

    <Fact>
    Public Sub BeliTiketFromPuloGebangOnABSTripReachesBothGates()
        Dim hosts As OutsideHostsServer = StartHosts()
        Using db As New TestDb()
            TicketTests.Trips(db)
            ' Both gate settings must be "Yes" for the purchase to reach the DIPASS and Pulo
            ' Gebang hosts checked below.
            db.Config("Use DIPASS Gate", "Yes")
            db.Config("Use Post Gate Pulo Gebang", "Yes")
            Dim r = New Service1().BeliTiket(New BeliTiket With {.KodePerjalanan = "BS0001", .SeatNumberList = New List(Of String) From {"3"}, .NamaList = New List(Of String) From {"Budi"},
                .NoHPList = New List(Of String) From {"081234567890"}, .Harga = "150000", .KodePickup = "PK1", .KodeDestinasi = "DS1", .IdentityNo = "317", .IdentityType = "KTP",
                .IdMenuMakanan = 1, .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code})
            Assert.Equal(1, r.TotalSuccess)
            Assert.Equal("true", r.TtpgResult)
            Assert.Contains("""action"":""reservation""", r.DipassResult)
            ' Single fails unless exactly one boarding request arrived, and that request must
            ' carry the new ticket code and passenger name.
            Dim boarding = hosts.Received.Single(Function(x) x("path") = "/boarding")
            Assert.Contains("""ticket_id"":""" & r.Information(0).KodeTiket & """", boarding("body"))
            Assert.Contains("""name"":""Budi""", boarding("body"))
            ' The query arrives URL-encoded, so %20 is turned back into spaces before matching the
            ' destination name.
            Assert.Contains("TERMINAL BUNGURASIH", hosts.Received.Single(Function(x) x("path") = "/tujuan")("query").Replace("%20", " "))
            Assert.Contains("""Nama"":""Budi""", hosts.Received.Single(Function(x) x("path") = "/reservation")("body"))
        End Using
    End Sub

    <Fact>
    Public Sub RefundTiketSendsTheRefundToDipass()
        Dim hosts As OutsideHostsServer = StartHosts()
        Using db As New TestDb()
            TicketTests.Trips(db)
            db.Config("Use DIPASS Gate", "Yes")
            TicketTests.Ticket(db, "KT1", "BS0001", "C3", "Budi")
            db.Exec("UPDATE Process_Tiket SET Refund = 'Yes'")
            ' An unconfirmed refund row for the same trip, seat and passenger as ticket KT1, which
            ' is already flagged as refunded.
            db.Exec("INSERT INTO Process_Refund (KodeRefund, KodePerjalanan, NomorBangku, NamaPenumpang, NoHP, KodeAgen, RefundValue, Confirmed) VALUES ('RF1', 'BS0001', 'C3', 'Budi', '0811', 'AG01', 200000, 'No')")
            Dim r = New Service1().RefundTiket(New RefundTiket With {.KodeTiket = "KT1", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code})
            Assert.Equal("Success", r.Result)
            Dim refund = hosts.Received.Single(Function(x) x("path") = "/refund")
            Assert.Contains("""Nama"":""Budi""", refund("body"))
            ' The key recorded with the refund request must equal the value set in the test
            ' settings.
            Assert.Equal("dipass-test", refund("key"))
        End Using
    End Sub

    <Fact>
    Public Sub InputSuratJalanSendsThePushForTheReceivingAgent()
        Dim hosts As OutsideHostsServer = StartHosts()
        Using db As New TestDb()
            SuratJalanSeed.Base(db)
            SuratJalanSeed.Paket(db, "P1", "AG01", "DP02", Date.Now)
            Dim r = New Service1().InputSuratJalanPengirimanPaket(New InputSuratJalanPengirimanPaket With {.KodeDestinasi = "DP02", .KodePerjalanan = "J1", .KodeAgenPenerima = "AG02",
                .NoPengiriman = New List(Of String) From {"P1"}, .Lintang = "0", .Bujur = "0", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code})
            ' Exactly one push notification is expected. It targets the receiving agent AG02 and
            ' quotes the returned note number.
            Dim push = hosts.Received.Single(Function(x) x("path") = "/notifications")("body")
            Assert.Contains("""value"":""AG02""", push)
            Assert.Contains("""en"":""No SJ : " & r.NoSuratJalan & """", push)
            Assert.Contains("""app_id"":""app-test""", push)
        End Using
    End Sub

End Class
