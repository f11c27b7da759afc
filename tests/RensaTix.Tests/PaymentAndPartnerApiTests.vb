Imports System.Net
Imports System.ServiceModel
Imports System.ServiceModel.Web

''' <summary>
''' Tests two entry points for outside callers: the payment callback of Service1, reached over real
''' HTTP, and the partner schedule query of JaldeBexApiService, called directly. Payment tests seed
''' bookings with InsertBookings, post through PostPayment, which opens and closes its own host on
''' each call, and read the results back through Tickets. Schedule tests also check the per-key
''' request counter and its refusal after three requests in the window.
''' </summary>
Public Class PaymentAndPartnerApiTests

    ' PaymentResult reads its header through WebOperationContext: a host on 127.0.0.1 with the project's JSON behavior.
    Private Shared Function PostPayment(token As String, referenceId As String) As String
        ' Port 0 makes the OS pick a free port; the listener is stopped at once so the host can
        ' bind that same port.
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim host As New WebServiceHost(GetType(Service1), New Uri("http://127.0.0.1:" & port & "/"))
        ' Because the endpoint is mounted under "json", the operation lives at
        ' /json/PaymentResult; the wrapped body style is why the posted JSON nests the payment
        ' under the parameter key "p_".
        host.AddServiceEndpoint(GetType(I_BRIVETROService), New WebHttpBinding(), "json").Behaviors.Add(
            New WrappedJsonWebHttpBehavior With {.DefaultBodyStyle = WebMessageBodyStyle.Wrapped, .DefaultOutgoingResponseFormat = WebMessageFormat.Json})
        host.Open()
        Try
            Using wc As New WebClient()
                wc.Headers("Content-Type") = "application/json"
                wc.Headers("x-callback-token") = token
                ' The tests expect data.id to become the tickets' PaymentNo, created to become
                ' their PaymentDate, and reference_id to select the booking.
                Return wc.UploadString("http://127.0.0.1:" & port & "/json/PaymentResult",
                    "{""p_"":{""created"":""2025-01-15T10:30:00"",""data"":{""id"":""PAY-9"",""payment_method"":{""reference_id"":""" & referenceId & """}}}}")
            End Using
        Finally
            ' Closing in Finally frees the host and its port even when UploadString throws on an
            ' error status.
            host.Close()
        End Try
    End Function

    Private Shared Sub InsertBookings(db As TestDb)
        db.Config("Application_XenditCallbackToken", "tok")
        db.Exec("INSERT INTO Process_Jadwal (KodePerjalanan, KodeRute, WaktuKeberangkatan, WaktuSampai, Status) VALUES ('T1', 'R1', '2025-01-20 08:00:00', '2025-01-20 18:00:00', 'OPEN')")
        db.Exec("INSERT INTO Security_OnlineUser (UserId, UserFullName) VALUES ('ou1', 'Ani')")
        ' BK001 mixes two BOOKED tickets with a CANCELLED one; BK002 is a second booking whose
        ' ticket and virtual account must stay untouched.
        db.Exec("INSERT INTO Process_Tiket (KodeTiket, KodePerjalanan, NomorBangku, Harga, CB, BookingId, BookingStatus) VALUES " &
                "('K1', 'T1', 'A1', 100000, 'ou1', 'BK001', 'BOOKED'), ('K2', 'T1', 'A2', 100000, 'ou1', 'BK001', 'BOOKED'), " &
                "('K3', 'T1', 'A3', 100000, 'ou1', 'BK001', 'CANCELLED'), ('K4', 'T1', 'A4', 100000, 'ou1', 'BK002', 'BOOKED')")
        db.Exec("INSERT INTO Process_VirtualAccount (VACode, Bank, VAStatus, KodeBooking) VALUES ('V1', 'BCA', 'OPEN', 'BK001'), ('V2', 'BNI', 'OPEN', 'BK002')")
    End Sub

    Private Shared Function Tickets(db As TestDb) As String
        ' Lists tickets as code:status:payment number in code order; COALESCE turns a null
        ' PaymentNo into an empty tail, e.g. "K3:CANCELLED:".
        Return db.Scalar("SELECT group_concat(KodeTiket || ':' || BookingStatus || ':' || COALESCE(PaymentNo, ''), ' ') FROM (SELECT * FROM Process_Tiket ORDER BY KodeTiket)")
    End Function

    <Fact>
    Public Sub PaymentResultIssuesOnlyTheBookedTicketsOfTheBooking()
        Using db As New TestDb()
            InsertBookings(db)
            Dim reply As String = PostPayment("tok", "RTX-001")
            Assert.Contains("""Message"":""Payment Process is Successful""", reply)
            Assert.Contains("""Result"":""Success""", reply)
            ' Only the BOOKED tickets of the paid booking become ISSUED with PAY-9; the cancelled
            ' K3 and BK002's K4 keep their state.
            Assert.Equal("K1:ISSUED:PAY-9 K2:ISSUED:PAY-9 K3:CANCELLED: K4:BOOKED:", Tickets(db))
            ' The date is read as text and then parsed, so the check holds however the column
            ' stores it.
            Assert.Equal(New Date(2025, 1, 15, 10, 30, 0), CDate(db.Scalar("SELECT CAST(PaymentDate AS TEXT) FROM Process_Tiket WHERE KodeTiket = 'K2'")))
            Assert.Equal("DONE OPEN", db.Scalar("SELECT group_concat(VAStatus, ' ') FROM (SELECT * FROM Process_VirtualAccount ORDER BY VACode)"))
        End Using
    End Sub

    <Fact>
    Public Sub PaymentResultFailsOnWrongTokenOrUnknownBooking()
        Using db As New TestDb()
            InsertBookings(db)
            ' One call has a wrong token; the other has the right token with a reference that
            ' matches no booking.
            For Each tokenAndBooking As String() In {New String() {"bad", "RTX-001"}, New String() {"tok", "RTX-777"}}
                Dim reply As String = PostPayment(tokenAndBooking(0), tokenAndBooking(1))
                Assert.Contains("""Message"":""Payment Process Failed""", reply)
                Assert.Contains("""Result"":""Failed""", reply)
            Next
            Assert.Equal("K1:BOOKED: K2:BOOKED: K3:CANCELLED: K4:BOOKED:", Tickets(db))
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM Process_VirtualAccount WHERE VAStatus = 'DONE'"))
        End Using
    End Sub

    <Fact>
    Public Sub JadwalPerjalananListsOpenTripsByRangeStartDateOrToday()
        Using db As New TestDb()
            db.Exec("INSERT INTO Security_ApiKey (ApiKey) VALUES ('KEY1'), ('KEY2')")
            db.Exec("INSERT INTO Administration_City (KodeKota, NamaKota) VALUES ('JKT', 'Jakarta'), ('SBY', 'Surabaya')")
            db.Exec("INSERT INTO Administration_RuteLayanan (KodeRute, KodeTipeBus, Origin, Destination, Catatan, Catatan2) VALUES ('R1', 'EXE', 'JKT', 'SBY', 'via Tol', 'Semarang'), ('R2', 'EDD', 'SBY', 'JKT', 'x', 'y')")
            db.Exec("INSERT INTO Administration_BusType (KodeTipeBus, NamaTipeBus) VALUES ('EXE', 'Executive'), ('EDD', 'Double Decker')")
            db.Exec("INSERT INTO Administration_Bus (KodeBus, NoPlatKendaraan) VALUES ('B1', 'B 1234 XY'), ('B2', 'L 9 Z')")
            db.Exec("INSERT INTO Administration_Employee (KodeKaryawan, Nama) VALUES ('D1', 'Budi'), ('D2', 'Candra'), ('K1', 'Dedi')")
            Dim today As String = Date.Today.ToString("yyyy-MM-dd")
            db.Exec("INSERT INTO Process_Jadwal (KodePerjalanan, KodeRute, KodeBus, KodeDriver, KodeDriver2, KodeKenek, WaktuKeberangkatan, WaktuSampai, Catatan, Status) VALUES " &
                    "('J1', 'R1', 'B1', 'D1', 'D2', 'K1', '2025-03-10 08:00:00', '2025-03-10 20:00:00', 'pagi', 'OPEN'), " &
                    "('J2', 'R2', 'B2', '', 'D2', 'K1', '2025-03-12 09:00:00', '2025-03-12 21:00:00', '', 'OPEN'), " &
                    "('J3', 'R1', 'B1', 'D1', '', 'K1', '2025-03-11 08:00:00', '2025-03-11 20:00:00', '', 'CLOSED'), " &
                    "('J4', 'R1', 'B1', 'D1', '', 'K1', '2025-03-20 08:00:00', '2025-03-20 20:00:00', '', 'OPEN'), " &
                    "('J5', 'R2', 'B2', 'D2', '', 'K1', '" & today & " 23:00:00', '" & today & " 23:30:00', '', 'OPEN')")
            Dim svc As New JaldeBexApiService()

            ' Both ends of the range are inclusive: J2 on 03-12 is listed, while J3 inside the
            ' range is not, because it is CLOSED.
            Dim range As List(Of JadwalPerjalanan) = svc.JadwalPerjalanan("KEY1", "2025-03-10", "2025-03-12")
            Assert.Equal({"J1", "J2"}, range.Select(Function(t) t.KodePerjalanan))
            Dim j1 As JadwalPerjalanan = range(0)
            ' Drivers are joined with " - ", times are cut to minutes, and this service reports
            ' AvailableSeat as "-".
            Assert.Equal({"R1", "B1", "D1 - D2", "K1", "2025-03-10 08:00", "2025-03-10 20:00", "pagi", "Jakarta", "Surabaya", "via Tol", "Semarang", "EXE", "Executive", "B 1234 XY", "Budi - Candra", "Dedi", "-"},
                         {j1.KodeRute, j1.KodeBus, j1.KodeDriver, j1.KodeKenek, j1.WaktuKeberangkatan, j1.WaktuSampai, j1.Catatan, j1.Origin, j1.Destination, j1.CatatanRute, j1.CatatanRute2, j1.KodeTipeBus, j1.NamaTipeBus, j1.NoPlatKendaraan, j1.NamaSupir, j1.NamaKenek, j1.AvailableSeat})
            ' With the first driver empty, the join drops it instead of leaving a leading
            ' separator.
            Assert.Equal({"D2", "Candra"}, {range(1).KodeDriver, range(1).NamaSupir})

            Assert.Equal({"J4"}, svc.JadwalPerjalanan("KEY1", "2025-03-20").Select(Function(t) t.KodePerjalanan))
            ' With no date, only today's trip J5 is returned.
            Assert.Equal({"J5"}, svc.JadwalPerjalanan("KEY1").Select(Function(t) t.KodePerjalanan))
            ' All three KEY1 calls fall into one counter row, which ends at 3.
            Assert.Equal("KEY1:3", db.Scalar("SELECT group_concat(ApiKey || ':' || Counter) FROM Security_Api_Commercial_Request"))
        End Using
    End Sub

    <Fact>
    Public Sub JadwalPerjalananRefusesUnknownKeyAndFourthRequestInTheWindow()
        Using db As New TestDb()
            db.Exec("INSERT INTO Security_ApiKey (ApiKey) VALUES ('KEY1'), ('KEY2')")
            ' KEY1 already has 3 requests from 10 minutes ago; KEY2's row is 90 minutes old and
            ' must be left alone.
            db.Exec("INSERT INTO Security_Api_Commercial_Request (ApiKey, RequestDateTime, Counter) VALUES ('KEY1', @p0, 3), ('KEY2', @p1, 1)", Date.Now.AddMinutes(-10), Date.Now.AddMinutes(-90))
            Dim svc As New JaldeBexApiService()

            Assert.Null(svc.JadwalPerjalanan("NOPE"))
            ' The refused fourth request does not raise the counter above 3.
            Assert.Null(svc.JadwalPerjalanan("KEY1"))
            Assert.Equal("1:KEY1:3 2:KEY2:1", db.Scalar("SELECT group_concat(Id || ':' || ApiKey || ':' || Counter, ' ') FROM Security_Api_Commercial_Request"))

            db.Exec("UPDATE Security_Api_Commercial_Request SET RequestDateTime = @p0 WHERE ApiKey = 'KEY1'", Date.Now.AddMinutes(-61))
            Assert.NotNull(svc.JadwalPerjalanan("KEY1"))
            ' Once the row is 61 minutes old, a new KEY1 row with counter 1 is added, and the old
            ' rows stay as they were.
            Assert.Equal("1:KEY1:3 2:KEY2:1 3:KEY1:1", db.Scalar("SELECT group_concat(Id || ':' || ApiKey || ':' || Counter, ' ') FROM Security_Api_Commercial_Request"))
        End Using
    End Sub

End Class
