''' <summary>
''' Exercises Service1's ticket operations, each test on a fresh TestDb: selling seats, reprinting,
''' passenger search, the one-time scans, the agent's trip manifest and the results for bad
''' credentials. Trips seeds routes, trips, schedule prices, pickup discounts and meal menus; Ticket
''' adds already sold tickets; Order builds a purchase for user u1 at the caller's price 150000 from
''' pickup PK2. Tests that only scan or list tickets seed Ticket rows without calling Trips.
''' </summary>
Public Class TicketTests

    ''' <summary>Trips BS0001 (ESC-26, priced by ViewSchedulePrice) and BS0002 (SHD-40, caller's price), both in three days.</summary>
    Friend Shared Sub Trips(db As TestDb)
        ' Both gate settings are set to 'No' in every test that calls Trips.
        db.Config("Use DIPASS Gate", "No")
        db.Config("Use Post Gate Pulo Gebang", "No")
        db.Exec("INSERT INTO Administration_City (KodeKota, NamaKota) VALUES ('JKT', 'JAKARTA'), ('SBY', 'SURABAYA')")
        db.Exec("INSERT INTO Administration_BusType (KodeTipeBus, NamaTipeBus) VALUES ('ESC-26', 'SUITE CLASS 26'), ('SHD-40', 'SHD 40')")
        ' Seat letters per bus type: ESC-26 seats are stored with the prefix C, SHD-40 seats with
        ' A.
        db.Exec("INSERT INTO Helper_KodeBangkuBus (KodeTipeBus, KodeBangku) VALUES ('ESC-26', 'C'), ('SHD-40', 'A')")
        db.Exec("INSERT INTO Administration_RuteLayanan (KodeRute, KodeTipeBus, Origin, Destination, CB, CO) VALUES ('R1', 'ESC-26', 'JKT', 'SBY', 'adm', '2025-01-01'), ('R2', 'SHD-40', 'SBY', 'JKT', 'adm', '2025-01-01')")
        db.Exec("INSERT INTO Administration_Bus (KodeBus, NoPlatKendaraan) VALUES ('B1', 'B 1234 XY'), ('B2', 'L 77 ZZ')")
        Dim dep As Date = Date.Today.AddDays(3).AddHours(19).AddMinutes(30)
        ' Both trips leave at the same time, three days ahead at 19:30; only BS0001 carries a
        ' Catatan.
        db.Exec("INSERT INTO Process_Jadwal (KodePerjalanan, KodeRute, KodeBus, WaktuKeberangkatan, Catatan) VALUES ('BS0001', 'R1', 'B1', @p0, 'Boarding 19:00'), ('BS0002', 'R2', 'B2', @p0, NULL)", dep)
        ' Only BS0001 has schedule prices, one per seat type; BS0002 has none, which is why its
        ' sale keeps the caller's Harga.
        db.Exec("INSERT INTO Process_JadwalHarga (KodePerjalanan, TipeBangku, Harga) VALUES ('BS0001', 'REGULER', 300000), ('BS0001', 'SLEEPER', 450000)")
        ' PK2 carries a 20000 PotonganHarga on R1 and PK1 none; PK3 is not on the route at all.
        db.Exec("INSERT INTO Administration_RuteLayanan_Pickup (KodeRutePickup, KodeRute, KodePickup, PotonganHarga, CB, CO) VALUES ('RP1', 'R1', 'PK1', 0, 'adm', '2025-01-01'), ('RP2', 'R1', 'PK2', 20000, 'adm', '2025-01-01')")
        db.Exec("INSERT INTO Administration_RuteLayanan_Destination (KodeRuteDestinasi, KodeRute, KodeDestinasi, PotonganHarga, CB, CO) VALUES ('RD1', 'R1', 'DS1', 0, 'adm', '2025-01-01')")
        db.Exec("INSERT INTO Administration_PickupPoint (KodePickup, PickupPoint, AlamatPickupPoint, CB, CO) VALUES ('PK1', 'PULO GEBANG', '-', 'adm', '2025-01-01'), ('PK2', 'KAMPUNG RAMBUTAN', '-', 'adm', '2025-01-01'), ('PK3', 'BEKASI', '-', 'adm', '2025-01-01')")
        db.Exec("INSERT INTO Administration_DestinationPoint (KodeDestinasi, DestinationPoint) VALUES ('DS1', 'TERMINAL BUNGURASIH'), ('DS2', 'PULO GEBANG')")
        db.Exec("INSERT INTO Administration_MenuMakanan (KodeMenuId, JudulMenu) VALUES (1, 'Nasi Rames'), (2, 'Soto')")
    End Sub

    ''' <summary>A ticket row: code, trip, seat, name, agent, pickup, ScanTiket.</summary>
    Friend Shared Sub Ticket(db As TestDb, kode As String, trip As String, seat As String, nama As String, Optional agen As String = "AG01", Optional pickup As String = "PK2", Optional scan As String = "No")
        ' Every seeded ticket costs 250000, goes to DS1, was made by 'kasir' at a fixed CO, and
        ' has neither check point nor meal coupon scanned.
        db.Exec("INSERT INTO Process_Tiket (KodeTiket, KodePerjalanan, NomorBangku, NamaPenumpang, NoHP, Harga, ScanTiket, ScanCheckPoint, ScanKuponMakan, Refund, KodePickup, KodeDestinasi, KodeAgen, CB, CO) VALUES (@p0, @p1, @p2, @p3, '0811', 250000, @p6, 'No', 'No', 'No', @p5, 'DS1', @p4, 'kasir', '2025-01-02 08:15:00')", kode, trip, seat, nama, agen, pickup, scan)
    End Sub

    Private Shared Function Order(trip As String, seats As String(), names As String(), phones As String()) As BeliTiket
        ' Harga is passed as a string; pickup PK2 and meal menu 1 apply to every seat in the
        ' order.
        Return New BeliTiket With {.KodePerjalanan = trip, .SeatNumberList = seats.ToList(), .NamaList = names.ToList(), .NoHPList = phones.ToList(),
            .Harga = "150000", .KodePickup = "PK2", .KodeDestinasi = "DS1", .IdentityNo = "317", .IdentityType = "KTP", .IdMenuMakanan = 1,
            .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code}
    End Function

    <Fact>
    Public Sub BeliTiketSellsSeatsAtTheSchedulePrice()
        Using db As New TestDb()
            Trips(db)
            Dim ym As String = Date.Now.ToString("yyMM")
            ' This month's highest plain KT ticket has running number 00007; the KTJR row with
            ' 00050 has another prefix and is expected not to raise it.
            Ticket(db, "KT" & ym & "00007000265" & "1", "BS0002", "A1", "Lama")
            Ticket(db, "KTJR" & ym & "00050000265" & "2", "BS0002", "A2", "Lain")
            Dim r = New Service1().BeliTiket(Order("BS0001", {"3", "12"}, {"Budi", "Sari"}, {"081234567890", "-"}))
            Assert.Equal("Success", r.Result)
            Assert.Equal(2, r.TotalSuccess)
            Assert.Equal(0, r.TotalFailed)
            ' Running numbers 00008 and 00009 follow the seeded 00007, and each code ends with its
            ' seat number.
            Dim k1 As String = "KT" & ym & "00008" & "0001" & "67" & "3"
            Assert.Equal({k1, "KT" & ym & "00009000167" & "12"}, r.Information.Select(Function(x) x.KodeTiket).ToArray())
            Dim i = r.Information(0)
            ' The expected 280000 for seat 3 equals the REGULER 300000 less PK2's 20000; the route
            ' reads as the origin and destination city names.
            Assert.Equal({"Budi", "JAKARTA - SURABAYA", "KAMPUNG RAMBUTAN", "TERMINAL BUNGURASIH", "SUITE CLASS 26", "3", "280000", "Boarding 19:00", "B 1234 XY", "Nasi Rames"},
                         {i.NamaPenumpang, i.AsalTujuan, i.PickupPoint, i.DestinationPoint, i.NamaTipeBus, i.NomorBangku, i.Harga, i.Catatan, i.NoPlatKendaraan, i.MenuTitle})
            ' Departure is formatted with Indonesian month names and the time appended.
            Assert.Equal(Date.Today.AddDays(3).ToString("dd MMM yyyy", New Globalization.CultureInfo("id-ID")) & " 19:30", i.WaktuKeberangkatan)
            ' Seat 12 is expected at 430000, the SLEEPER 450000 less the same 20000.
            Assert.Equal("430000", r.Information(1).Harga)
            ' In the table the seat is stored with the bus type's letter (C12), while Information
            ' keeps the seat as ordered.
            Assert.Equal("C12|Sari|AG01|u1|No|1|KTP", db.Scalar("SELECT NomorBangku||'|'||NamaPenumpang||'|'||KodeAgen||'|'||CB||'|'||ScanTiket||'|'||IdMenuMakanan||'|'||IdentityType FROM Process_Tiket WHERE KodePerjalanan='BS0001' AND NomorBangku='C12'"))
            ' Sari, whose phone is '-', is expected not to be saved as a customer.
            Assert.Equal("Budi", db.Scalar("SELECT group_concat(NamaPenumpang) FROM Administration_Customer"))
        End Using
    End Sub

    <Fact>
    Public Sub BeliTiketListsSoldSeatsAndUsesTheCallersPrice()
        Using db As New TestDb()
            Trips(db)
            ' A5 is taken on BS0002, but A6 was sold on BS0001, so seat 6 is still free on this
            ' trip.
            Ticket(db, "KTX1", "BS0002", "A5", "Lama")
            Ticket(db, "KTX2", "BS0001", "A6", "Lain")
            Dim r = New Service1().BeliTiket(Order("BS0002", {"5", "6"}, {"Budi", "Sari"}, {"0", "0"}))
            Assert.Equal("Success", r.Result)
            Assert.Equal({1, 1}, {r.TotalSuccess, r.TotalFailed})
            ' The order succeeds in part: seat 5 is reported sold out and only seat 6 is sold.
            Assert.Equal({"5"}, r.DaftarBangkuSoldOut.ToArray())
            Assert.Equal("6", r.Information.Single().NomorBangku)
            ' With no schedule prices for BS0002, the stored price is the caller's 150000.
            Assert.Equal("150000", db.Scalar("SELECT Harga||'' FROM Process_Tiket WHERE KodePerjalanan='BS0002' AND NomorBangku='A6'"))
        End Using
    End Sub

    <Fact>
    Public Sub BeliTiketRefusesStandingBeyondTenAndApostrophes()
        Using db As New TestDb()
            Trips(db)
            ' Eight standing tickets on BS0002; STAND9 below sits on BS0001 and must not count
            ' toward BS0002's limit.
            For n As Integer = 1 To 8
                Ticket(db, "KTS" & n, "BS0002", "STAND" & n, "P" & n)
            Next
            Ticket(db, "KTS9", "BS0001", "STAND9", "P9")
            Dim svc As New Service1()
            Dim r = svc.BeliTiket(Order("BS0002", {"STAND9", "STAND10", "STAND11"}, {"A", "B", "C"}, {"0", "0", "0"}))
            ' Ten standing places less eight sold leaves two, so an order for three fails as a
            ' whole and sells nothing.
            Assert.Equal({"Failed, Sorry, only 2 ticket(s) for standing available.", "3"}, {r.Result, r.TotalFailed.ToString()})
            Ticket(db, "KTS10", "BS0002", "STAND9", "P9")
            Ticket(db, "KTS11", "BS0002", "STAND10", "P10")
            r = svc.BeliTiket(Order("BS0002", {"STAND11"}, {"A"}, {"0"}))
            ' With ten sold the limit is reached, and even one standing seat fails.
            Assert.Equal({"Failed, Sorry, ticket(s) for standing has sold out.", "1"}, {r.Result, r.TotalFailed.ToString()})
            r = svc.BeliTiket(Order("BS0002", {"7", "8"}, {"Budi", "O'Neil"}, {"0", "0"}))
            ' One apostrophe in any name rejects the whole order, Budi's seat included.
            Assert.Equal({"Failed, Sorry, passsenger name contains apostrophe (') symbol.", "2"}, {r.Result, r.TotalFailed.ToString()})
            ' Eleven rows are exactly the seeded ones, so none of the failed orders wrote a
            ' ticket.
            Assert.Equal(11L, db.Scalar("SELECT count(*) FROM Process_Tiket"))
            ' Only the standing seats of an order count against the ten: 8 sold + 1 fits beside two numbered seats.
            db.Exec("DELETE FROM Process_Tiket WHERE KodeTiket IN ('KTS10', 'KTS11')")
            r = svc.BeliTiket(Order("BS0002", {"7", "8", "STAND9"}, {"A", "B", "C"}, {"0", "0", "0"}))
            Assert.Equal({"Success", "3"}, {r.Result, r.TotalSuccess.ToString()})
        End Using
    End Sub

    <Fact>
    Public Sub PrintUlangTiketGivesTheTicketsData()
        Using db As New TestDb()
            Trips(db)
            ' Renaming the bus type shows that the reprint reads the current NamaTipeBus.
            db.Exec("UPDATE Administration_BusType SET NamaTipeBus = 'SUPER DOUBLE DECKER 36' WHERE KodeTipeBus = 'ESC-26'")
            Ticket(db, "KT1", "BS0001", "D1A", "Budi")
            Ticket(db, "KT2", "BS0001", "D2B", "Sari")
            Dim svc As New Service1()
            Dim r = svc.PrintUlangTiket("KT2", "u1", TestDb.Auth, TestDb.Code)
            ' Seat D2B is expected back as 2B, without its first letter, and Message is empty on
            ' success.
            Assert.Equal({"Success", "", "KT2", "Sari", "2B", "250000", "SUPER DOUBLE DECKER 36"},
                         {r.Result, r.Message, r.Information.KodeTiket, r.Information.NamaPenumpang, r.Information.NomorBangku, r.Information.Harga, r.Information.NamaTipeBus})
            r = svc.PrintUlangTiket("KT9", "u1", TestDb.Auth, TestDb.Code)
            ' An unknown code gives Failed with a message and leaves Information as Nothing.
            Assert.Equal({"Failed", "No Tiket tidak ditemukan. Silahkan periksa kembali"}, {r.Result, r.Message})
            Assert.Null(r.Information)
        End Using
    End Sub

    <Fact>
    Public Sub SearchDataFindsPassengersByNameStart()
        Using db As New TestDb()
            db.Exec("INSERT INTO Administration_Customer (NamaPenumpang, NoHP, CB, CO) VALUES ('Budiman', '0812', 'u1', '2025-01-01'), ('Budi Santoso', '0813', 'u1', '2025-01-01'), ('Ani Budi', '0814', 'u1', '2025-01-01')")
            ' Lower-case 'bud' is expected to match names starting with it in any case; 'Ani Budi'
            ' only contains it and is left out.
            Dim r = New Service1().SearchData("bud", "u1", TestDb.Auth, TestDb.Code)
            ' Expected in name order: the space after 'Budi' sorts before the 'm' of 'Budiman'.
            Assert.Equal({"Budi Santoso/0813", "Budiman/0812"}, r.Select(Function(x) x.Nama & "/" & x.NoHP).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ScanKonfirmasiTiketScansOnceAndCountsTheTrip()
        Using db As New TestDb()
            Ticket(db, "KT1", "BS0001", "C1", "Budi")
            Ticket(db, "KT2", "BS0001", "C2", "Sari", scan:="Yes")
            ' KT2 was scanned before on the same trip and KT3 on another trip, so TotalScan after
            ' scanning KT1 is 2.
            Ticket(db, "KT3", "BS0002", "A1", "Ani", scan:="Yes")
            Dim svc As New Service1()
            Dim p As New ScanTiket With {.KodeTiket = "KT1", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code}
            Dim r = svc.ScanKonfirmasiTiket(p)
            Assert.Equal({"Success", "Tiket : KT1 sukses dikonfirmasi", "2"}, {r.Result, r.Message, r.TotalScan})
            ' Scanning records 'Yes', the scanning user and today's date in TanggalScan.
            Assert.Equal("Yes|u1|" & Date.Today.ToString("yyyy-MM-dd"), db.Scalar("SELECT ScanTiket||'|'||ScanTiketBy||'|'||substr(TanggalScan,1,10) FROM Process_Tiket WHERE KodeTiket='KT1'"))
            r = svc.ScanKonfirmasiTiket(p)
            ' A second scan of the same ticket fails with a message naming the ticket.
            Assert.Equal({"Failed", "Tiket : KT1 sudah di-scan sebelumnya"}, {r.Result, r.Message})
        End Using
    End Sub

    <Fact>
    Public Sub ScanCheckPointScansOnceAndCountsTheTrip()
        Using db As New TestDb()
            Ticket(db, "KT1", "BS0001", "C1", "Budi")
            Ticket(db, "KT2", "BS0002", "A1", "Ani")
            ' KT2's check point scan is on BS0002, so it is not counted and TotalScan is 1.
            db.Exec("UPDATE Process_Tiket SET ScanCheckPoint = 'Yes' WHERE KodeTiket = 'KT2'")
            Dim p As New ScanTiket With {.KodeTiket = "KT1", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code}
            Dim r = New Service1().ScanCheckPoint(p)
            Assert.Equal({"Success", "Tiket : KT1 sukses scan Check Point", "1"}, {r.Result, r.Message, r.TotalScan})
            Assert.Equal("Yes|u1", db.Scalar("SELECT ScanCheckPoint||'|'||ScanCheckPointBy FROM Process_Tiket WHERE KodeTiket='KT1' AND TanggalScanCP IS NOT NULL"))
            Assert.Equal("Tiket : KT1 sudah di-scan Check Point sebelumnya", New Service1().ScanCheckPoint(p).Message)
        End Using
    End Sub

    <Fact>
    Public Sub ScanKuponMakanScansOnceAndCountsTheTrip()
        Using db As New TestDb()
            Ticket(db, "KT1", "BS0001", "C1", "Budi")
            Ticket(db, "KT2", "BS0001", "C2", "Sari")
            ' KT2's coupon is already scanned on the same trip, so TotalScan becomes 2 after KT1.
            db.Exec("UPDATE Process_Tiket SET ScanKuponMakan = 'Yes' WHERE KodeTiket = 'KT2'")
            Dim p As New ScanTiket With {.KodeTiket = "KT1", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code}
            Dim r = New Service1().ScanKuponMakan(p)
            Assert.Equal({"Success", "Tiket : KT1 sukses scan Kupon Makan", "2"}, {r.Result, r.Message, r.TotalScan})
            Assert.Equal("Yes|u1", db.Scalar("SELECT ScanKuponMakan||'|'||ScanKuponMakanBy FROM Process_Tiket WHERE KodeTiket='KT1' AND TanggalScanKM IS NOT NULL"))
            Assert.Equal("Tiket : KT1 sudah di-scan Kupon Makan sebelumnya", New Service1().ScanKuponMakan(p).Message)
        End Using
    End Sub

    <Fact>
    Public Sub ManifestPerjalananListsTheAgentsPassengers()
        Using db As New TestDb()
            ' User u1 is agent AG01, whose pickup is PK1.
            db.Exec("INSERT INTO Administration_Agent (KodeAgen, NamaAgen, KodePickup) VALUES ('AG01', 'Agen Pulo Gebang', 'PK1'), ('AG02', 'REDBUS', 'PK9'), ('AG03', 'Agen Bekasi', 'PK3')")
            db.Exec("INSERT INTO Administration_PickupPoint (KodePickup, PickupPoint) VALUES ('PK1', 'PULO GEBANG'), ('PK3', 'BEKASI')")
            db.Exec("INSERT INTO Administration_DestinationPoint (KodeDestinasi, DestinationPoint) VALUES ('DS1', 'TERMINAL'), ('DS2', 'LAIN')")
            Ticket(db, "KT1", "BJR0001", "C2", "Budi", "AG01", "PK3", "Yes")
            Ticket(db, "KT2", "BJR0001", "C1", "Sari", "AG02", "PK1")
            ' KT3 is neither sold by AG01 nor picked up at PK1, and KT4 is on another trip; both
            ' are expected to be left out.
            Ticket(db, "KT3", "BJR0001", "C3", "Ani", "AG03", "PK3")
            Ticket(db, "KT4", "BJR0002", "C4", "Dodi", "AG01", "PK1")
            Dim r = New Service1().ManifestPerjalanan("BJR0001", "u1", TestDb.Auth, TestDb.Code)
            ' Rows are expected sorted by seat: C1 is another agent's sale picked up at PK1, C2 is
            ' AG01's own sale; RedBus reads Yes for the agent named REDBUS, and CO is cut to
            ' minutes.
            Assert.Equal({"C1|Sari|PULO GEBANG|TERMINAL|REDBUS|kasir|2025-01-02 08:15|No|Yes|No|KT2", "C2|Budi|BEKASI|TERMINAL|Agen Pulo Gebang|kasir|2025-01-02 08:15|Yes|No|No|KT1"},
                         r.Select(Function(x) String.Join("|", x.NomorBangku, x.NamaPenumpang, x.PickupPoint, x.DestinationPoint, x.NamaAgen, x.CB, x.CO, x.ScanTiket, x.RedBus, x.Traveloka, x.KodeTiket)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub WrongAuthenticationGetsTheFailureResult()
        Using db As New TestDb()
            Trips(db)
            Ticket(db, "KT1", "BS0001", "C1", "Budi")
            Dim svc As New Service1()
            Dim o = Order("BS0001", {"3"}, {"Budi"}, {"0"})
            o.Authentication = "wrong"
            ' A wrong Authentication fails the purchase, and so does a bad Code with the right
            ' Authentication.
            Assert.Equal("Failed", svc.BeliTiket(o).Result)
            o.Authentication = TestDb.Auth
            o.Code = "bad code"
            Assert.Equal("Failed", svc.BeliTiket(o).Result)
            Assert.Equal("Failed", svc.ScanKuponMakan(New ScanTiket With {.KodeTiket = "KT1", .UserId = "u1", .Authentication = TestDb.Auth, .Code = "bad code"}).Result)
            ' Each method shows the failure its own way: a message here, empty lists for search
            ' and manifest, and Message 'Failed' for the scan confirmation.
            Assert.Equal("Tidak memiliki akses", svc.PrintUlangTiket("KT1", "u1", "wrong", TestDb.Code).Message)
            Assert.Empty(svc.SearchData("Bu", "u1", TestDb.Auth, "bad code"))
            Assert.Equal("Failed", svc.ScanKonfirmasiTiket(New ScanTiket With {.KodeTiket = "KT1", .UserId = "u1", .Authentication = "wrong", .Code = TestDb.Code}).Message)
            Assert.Empty(svc.ManifestPerjalanan("BS0001", "u1", "wrong", TestDb.Code))
            ' KT1 is still unscanned, so neither rejected scan wrote anything.
            Assert.Equal(1L, db.Scalar("SELECT count(*) FROM Process_Tiket WHERE ScanTiket = 'No' AND ScanKuponMakan = 'No'"))
        End Using
    End Sub

End Class
