''' <summary>JadwalPerjalanan, JadwalPerjalananSettings, SeatSettings, CheckPrice, CheckSeatNumbers.</summary>
Public Class ScheduleSeatPriceTests

    ''' <summary>
    ''' Fixed once per test run; the seeded trips with a day offset of 1 depart on this date at
    ''' 08:00.
    ''' </summary>
    Private Shared ReadOnly Tomorrow As Date = Date.Today.AddDays(1)

    ''' <summary>Routes R1 (6 seats 'A', JKT-SBY), R2 (short trip, 4 seats 'B', pickups P1,P2, destinations D1..D3) and R3
    ''' (not the agent's); trips BS001 (R1, open, tomorrow), BS002 (closed), BS003 (R3), BS004 (R1, in two days),
    ''' BJR001 (R1), BS005 (R2).</summary>
    Private Shared Sub Seed(db As TestDb)
        db.Exec("INSERT INTO Administration_City (KodeKota, NamaKota) VALUES ('JKT','Jakarta'), ('SBY','Surabaya')")
        db.Exec("INSERT INTO Administration_BusType (KodeTipeBus, NamaTipeBus) VALUES ('EXE','Executive'), ('SHT','Shuttle')")
        db.Exec("INSERT INTO Helper_KodeBangkuBus (KodeTipeBus, KodeBangku) VALUES ('EXE','A'), ('SHT','B')")
        db.Exec("INSERT INTO Administration_Bus (KodeBus, KodeTipeBus, NoPlatKendaraan, KapasitasPenumpang) VALUES ('BUS1','EXE','B 1 AA',6), ('BUS2','SHT','B 2 BB',4)")
        db.Exec("INSERT INTO Administration_RuteLayanan (KodeRute, KodeTipeBus, Origin, Destination, HargaRekomendasi, PotonganHarga, Catatan, Catatan2, ShortTrip) VALUES " &
                "('R1','EXE','JKT','SBY',300000,10000,'Tol','Malam','No'), ('R2','SHT','JKT','SBY',100000,0,'','','Yes'), ('R3','EXE','SBY','JKT',300000,0,'','','No')")
        db.Exec("INSERT INTO Administration_AgentRoute (KodeAgen, KodeRute) VALUES ('AG01','R1'), ('AG01','R2'), ('AG02','R3')")
        db.Exec("INSERT INTO Administration_Employee (KodeKaryawan, Nama) VALUES ('D1','Budi'), ('D2','Andi'), ('K1','Kiki')")
        ' Each entry is code,route,status,day offset; every trip runs on BUS1, leaving at 08:00
        ' and arriving at 20:00.
        For Each t In {"BS001,R1,OPEN,1", "BS002,R1,CLOSED,1", "BS003,R3,OPEN,1", "BS004,R1,OPEN,2", "BJR001,R1,OPEN,1", "BS005,R2,OPEN,1"}
            Dim f = t.Split(","c)
            db.Exec("INSERT INTO Process_Jadwal (KodePerjalanan, KodeRute, KodeBus, KodeDriver, KodeDriver2, KodeKenek, WaktuKeberangkatan, WaktuSampai, Catatan, Status) VALUES (@p0,@p1,'BUS1','D1','D2','K1',@p2,@p3,'Pagi',@p4)",
                    f(0), f(1), Date.Today.AddDays(CInt(f(3))).AddHours(8), Date.Today.AddDays(CInt(f(3))).AddHours(20), f(2))
        Next
        db.Exec("INSERT INTO Administration_PickupPoint (KodePickup, PickupPoint, AlamatPickupPoint) VALUES ('P1','Pulo Gebang',''), ('P2','Cawang','')")
        db.Exec("INSERT INTO Administration_DestinationPoint (KodeDestinasi, DestinationPoint) VALUES ('D1','Cirebon'), ('D2','Semarang'), ('D3','Surabaya')")
        db.Exec("INSERT INTO Administration_RuteLayanan_Pickup (KodeRutePickup, KodeRute, KodePickup, NoUrutan, PotonganHarga) VALUES " &
                "('RP1','R1','P1',1,0), ('RP2','R1','P2',2,20000), ('RP3','R2','P1',1,0), ('RP4','R2','P2',2,0)")
        db.Exec("INSERT INTO Administration_RuteLayanan_Destination (KodeRuteDestinasi, KodeRute, KodeDestinasi, NoUrutan, PotonganHarga) VALUES " &
                "('RD1','R1','D2',1,0), ('RD2','R1','D3',2,50000), ('RD3','R2','D1',1,0), ('RD4','R2','D2',2,0), ('RD5','R2','D3',3,0)")
        ' Gives the rows of these five tables a creator and a creation time.
        For Each t In {"RuteLayanan", "RuteLayanan_Pickup", "RuteLayanan_Destination", "PickupPoint", "Bus"}
            db.Exec("UPDATE Administration_" & t & " SET CB = 'adm', CO = '2024-01-01 00:00:00'")
        Next
    End Sub

    ''' <summary>
    ''' Defaults to agent AG02 travelling from P1 to D3; unless kode is given, the ticket code is
    ''' "KT" plus trip and seat, e.g. KTBS001A1.
    ''' </summary>
    Private Shared Sub Ticket(db As TestDb, trip As String, seat As String, Optional agen As String = "AG02", Optional pickup As String = "P1", Optional dest As String = "D3", Optional kode As String = Nothing)
        db.Exec("INSERT INTO Process_Tiket (KodeTiket, KodePerjalanan, NomorBangku, KodeAgen, KodePickup, KodeDestinasi) VALUES (@p0,@p1,@p2,@p3,@p4,@p5)",
                If(kode, "KT" & trip & seat), trip, seat, agen, pickup, dest)
    End Sub

    Private Shared Sub Plot(db As TestDb, kode As String, agen As String, trip As String, seat As String)
        ' Reserves one seat of a trip for an agent from today until three days ahead.
        db.Exec("INSERT INTO Process_Plotting (KodePlotting, KodeAgen, KodeJadwal, TanggalMulai, TanggalBerakhir) VALUES (@p0,@p1,@p2,@p3,@p4)", kode, agen, trip, Date.Today, Date.Today.AddDays(3))
        db.Exec("INSERT INTO Process_PlottingSeat (KodePlotting, NoBangku) VALUES (@p0,@p1)", kode, seat)
    End Sub

    <Fact>
    Public Sub JadwalPerjalananListsTheAgentsOpenTripsOfTheDateWithFreeSeats()
        Using db As New TestDb()
            Seed(db)
            Ticket(db, "BS001", "A1")
            Ticket(db, "BS001", "STAND1")
            Ticket(db, "BS004", "A2")
            Dim list = New Service1().JadwalPerjalanan("u1", Tomorrow.ToString("yyyyMMdd"), TestDb.Auth, TestDb.Code)
            ' BS002 is closed, BS003's route is not the agent's, and BS004 is two days out; BJR001
            ' is also left out, although it is open, tomorrow and on R1.
            Assert.Equal({"BS001", "BS005"}, list.Select(Function(x) x.KodePerjalanan))
            Dim j = list(0)
            Assert.Equal("D1 - D2", j.KodeDriver)
            Assert.Equal("Budi - Andi", j.NamaSupir)
            Assert.Equal("Kiki", j.NamaKenek)
            Assert.Equal(Tomorrow.AddHours(8).ToString("yyyy-MM-dd HH:mm"), j.WaktuKeberangkatan)
            ' AvailableSeat is 5: six seats minus A1, since STAND1 takes no numbered seat and
            ' BS004's ticket belongs to another trip.
            Assert.Equal({"Jakarta", "Surabaya", "Tol", "Malam", "EXE", "Executive", "B 1 AA", "5"},
                         {j.Origin, j.Destination, j.CatatanRute, j.CatatanRute2, j.KodeTipeBus, j.NamaTipeBus, j.NoPlatKendaraan, j.AvailableSeat})
        End Using
    End Sub

    <Fact>
    Public Sub SettingsOfferSeatsNeitherSoldNorPlottedToOtherAgents()
        Using db As New TestDb()
            Seed(db)
            Plot(db, "PL1", "AG02", "BS001", "A2")
            Plot(db, "PL2", "AG02", "BS004", "A5")
            Ticket(db, "BS001", "A3")
            Ticket(db, "BS001", "STAND2")
            Ticket(db, "BS004", "A4")
            Dim s = New Service1().JadwalPerjalananSettings("BS001", "u1", TestDb.Auth, TestDb.Code)
            ' Of seats 1 to 6, A2 is plotted to AG02 and A3 is sold; A5 and A4 belong to BS004 and
            ' do not count.
            Assert.Equal({"1", "4", "5", "6"}, s.AvailableNumber)
            Assert.Equal("9", s.AvailableStand)
            ' Without a quota row, the agent gets "9999" and no quota message.
            Assert.Equal(("9999", ""), (s.Kuota, s.MessageKuota))
            Assert.Equal(("300000", "10000", "No"), (s.HargaRekomendasi, s.PotonganHarga, s.ShortTrip))
            ' Pickups and destinations follow the route's NoUrutan order.
            Assert.Equal({"Pulo Gebang", "Cawang"}, s.RLPickup.Select(Function(p) p.PickupPoint))
            Assert.Equal({"Semarang", "Surabaya"}, s.RLDestination.Select(Function(d) d.DestinationPoint))
            ' BJR trips take the route's cities as their only pickup and destination.
            Dim b = New Service1().JadwalPerjalananSettings("BJR001", "u1", TestDb.Auth, TestDb.Code)
            ' The pickup code is the origin city code, not a pickup point code.
            Assert.Equal(("JKT", "Jakarta"), (b.RLPickup.Single().KodePickup, b.RLPickup.Single().PickupPoint))
            Assert.Equal("Surabaya", b.RLDestination.Single().DestinationPoint)
            ' A standing ticket takes no numbered seat: seat 6 stays free.
            Ticket(db, "BS001", "STAND6")
            Assert.Equal({"1", "4", "5", "6"}, New Service1().JadwalPerjalananSettings("BS001", "u1", TestDb.Auth, TestDb.Code).AvailableNumber)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsShowTheQuotaLeftWhenTheAgentHasAQuota()
        Using db As New TestDb()
            Seed(db)
            ' Q2 belongs to BS004, so only Q1's maximum of 5 applies to BS001.
            db.Exec("INSERT INTO Process_PlottingKuota (KodePlottingKuota, KodeAgen, KodeJadwal, TanggalMulai, TanggalBerakhir, JumlahTiketMax) VALUES ('Q1','AG01','BS001',@p0,@p1,5), ('Q2','AG01','BS004',@p0,@p1,1)", Date.Today, Date.Today.AddDays(3))
            Ticket(db, "BS001", "A3", "AG01")
            Ticket(db, "BS001", "A4", "AG01")
            ' This ticket's code is "A5" rather than KT-prefixed.
            Ticket(db, "BS001", "A5", "AG01", kode:="A5")
            Ticket(db, "BS001", "A6", "AG02")
            Dim s = New Service1().JadwalPerjalananSettings("BS001", "u1", TestDb.Auth, TestDb.Code)
            ' Three AG01 tickets were added, yet 3 of 5 is left: the ticket coded "A5" is not
            ' counted, although its seat still counts as sold below.
            Assert.Equal("3", s.Kuota)
            Assert.Equal("Maksimal kuota : 5" & vbCrLf & "Kuota terakhir yang tersedia: 3", s.MessageKuota)
            ' Seats 3 to 6 are sold, A6 by the other agent, which leaves seats 1 and 2.
            Assert.Equal({"1", "2"}, s.AvailableNumber)
        End Using
    End Sub

    <Fact>
    Public Sub ShortTripTicketBlocksOnlyOverlappingSegments()
        Using db As New TestDb()
            Seed(db)
            ' The tests treat BS005's stops in the order P1, P2, D1, D2, D3; a ticket holds its
            ' seat only between its pickup and its destination.
            Ticket(db, "BS005", "B1", pickup:="P1", dest:="D1")
            Ticket(db, "BS005", "B2", pickup:="D1", dest:="D3")
            Ticket(db, "BS005", "B3", pickup:="P2", dest:="D2")
            Ticket(db, "BS001", "B4", pickup:="D1", dest:="D3")
            Dim svc As New Service1()
            Dim r = svc.SeatSettings(New SeatSettings With {.KodePerjalanan = "BS005", .KodePickup = "D1", .KodeDestinasi = "D3", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code})
            ' For D1 to D3: B1 ends at D1 and frees seat 1, B2 and B3 (P2 to D2) overlap, seat 4
            ' is unsold, and BS001's B4 belongs to another trip.
            Assert.Equal({"1", "4"}, r.AvailableNumber)
            ' A seat sold on two segments is taken when any of its tickets overlaps, not only the first.
            Ticket(db, "BS005", "B1b", pickup:="D1", dest:="D3")
            Dim taken = svc.CheckSeatNumbers(New CheckSeatNumbers With {.KodePerjalanan = "BS005", .SeatNumberList = New List(Of String) From {"1", "2", "3", "4"},
                                             .KodePickup = "D2", .KodeDestinasi = "D3", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code})
            ' For D2 to D3: seat 1 is taken by B1b though not by B1, and seat 2 by B2, while B3
            ' ends at D2 and leaves seat 3 free.
            Assert.Equal({"1", "2"}, taken)
            ' On a trip that is no short trip a sold seat is taken for the whole way; a standing ticket takes no seat.
            Ticket(db, "BS001", "A2", pickup:="P2", dest:="D2")
            Ticket(db, "BS001", "STAND1")
            ' A2 blocks seat 2 even though it ends at D2, and the earlier B4 ticket blocks seat 4.
            Assert.Equal({"1", "3", "5", "6"}, svc.SeatSettings(New SeatSettings With {.KodePerjalanan = "BS001", .KodePickup = "P1", .KodeDestinasi = "D3", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code}).AvailableNumber)
            ' The settings of a short trip offer every destination but the last as a pickup too.
            Assert.Equal({"P1", "P2", "D1", "D2"}, svc.JadwalPerjalananSettings("BS005", "u1", TestDb.Auth, TestDb.Code).RLPickup.Select(Function(p) p.KodePickup))
        End Using
    End Sub

    <Fact>
    Public Sub CheckSeatNumbersReturnsTheSeatsAlreadyTaken()
        Using db As New TestDb()
            Seed(db)
            Ticket(db, "BS001", "A2")
            Ticket(db, "BS001", "STAND1")
            Ticket(db, "BS004", "A1")
            Dim taken = New Service1().CheckSeatNumbers(New CheckSeatNumbers With {.KodePerjalanan = "BS001", .SeatNumberList = New List(Of String) From {"1", "2", "STAND1", "STAND2"},
                                                        .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code})
            ' Only numbers already sold on BS001 come back, standing places included; BS004's A1
            ' and the unsold STAND2 do not.
            Assert.Equal({"2", "STAND1"}, taken)
        End Using
    End Sub

    <Fact>
    Public Sub CheckPriceTakesTheSegmentsPriceAndTheLastPickupForADestinationPoint()
        Using db As New TestDb()
            Seed(db)
            db.Exec("INSERT INTO Process_JadwalHarga (KodePerjalanan, TipeBangku, Harga) VALUES ('BS001','REGULER',300000), ('BS001','EXECUTIVE',400000), ('BS004','EXECUTIVE',500000)")
            Dim svc As New Service1()
            Dim p As New CheckPrice With {.KodePerjalanan = "BS001", .TipeBangku = "EXECUTIVE", .KodePickup = "P1", .KodeDestinasi = "D3", .UserId = "u1", .Code = TestDb.Code}
            ' 400000 for EXECUTIVE on BS001 minus D3's 50000 gives 350000; P1 has no discount, and
            ' the route's 10000 is not taken off.
            Assert.Equal("350000", svc.CheckPrice(p))
            p.KodePickup = "DP01"
            ' DP01 is not a pickup point, so the last pickup P2's 20000 also applies: 400000 -
            ' 50000 - 20000 = 330000.
            Assert.Equal("330000", svc.CheckPrice(p))
        End Using
    End Sub

    <Fact>
    Public Sub WrongAuthenticationOrCodeGetsTheEmptyResult()
        Using db As New TestDb()
            Seed(db)
            db.Exec("INSERT INTO Process_JadwalHarga (KodePerjalanan, TipeBangku, Harga) VALUES ('BS001','REGULER',300000)")
            Dim svc As New Service1()
            ' Wrong authentication yields an empty list rather than Nothing.
            Assert.Empty(svc.JadwalPerjalanan("u1", Tomorrow.ToString("yyyyMMdd"), "wrong", TestDb.Code))
            ' The settings come back as an object with no trip code.
            Assert.Null(svc.JadwalPerjalananSettings("BS001", "u1", "wrong", TestDb.Code).KodePerjalanan)
            ' A wrong code prices the seat at "0".
            Assert.Equal("0", svc.CheckPrice(New CheckPrice With {.KodePerjalanan = "BS001", .TipeBangku = "REGULER", .KodePickup = "P1", .KodeDestinasi = "D2", .UserId = "u1", .Code = "wrong"}))
        End Using
    End Sub

End Class
