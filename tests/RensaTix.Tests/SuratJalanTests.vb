''' <summary>Rows shared by the surat jalan tests.</summary>
Public Module SuratJalanSeed

    ''' <summary>Agents AG01 (pickup PK01) .. AG04, destinations DP01..DP03, route R1 PK01→DP02, trip J1 tomorrow.</summary>
    Public Sub Base(db As TestDb)
        ' Three destination points; DP02 (Solo) is the one most of these tests send parcels to.
        db.Exec("INSERT INTO Administration_DestinationPoint (KodeDestinasi, DestinationPoint) VALUES ('DP01','Jakarta'), ('DP02','Solo'), ('DP03','Yogya')")
        ' AG02 and AG04 both serve DP02, but only AG02 has PenerimaanPaket 'Yes', so AG02 is the
        ' receiving agent the tests expect for Solo.
        db.Exec("INSERT INTO Administration_Agent (KodeAgen, NamaAgen, KodePickup, KodeDestinasi, PenerimaanPaket, PersenPenerimaanPaket, CB, CO) VALUES " &
                "('AG01','Agen Pulo','PK01','DP01','Yes',5,'adm','2024-01-01'), ('AG02','Agen Solo','PK02','DP02','Yes',12.5,'adm','2024-01-01'), " &
                "('AG03','Agen Yogya','PK03','DP03','Yes',10,'adm','2024-01-01'), ('AG04','Kios Solo','PK04','DP02','No',10,'adm','2024-01-01')")
        db.Exec("INSERT INTO Administration_Bus (KodeBus, NoPlatKendaraan, TipeBus) VALUES ('B1','B 1 AA','Executive')")
        ' Trip J1 leaves tomorrow at 08:00 on route R1 with bus B1 and driver D1; Sj ties every
        ' note it adds to this trip.
        db.Exec("INSERT INTO Process_Jadwal (KodePerjalanan, KodeRute, KodeBus, KodeDriver, WaktuKeberangkatan, Catatan) VALUES ('J1','R1','B1','D1',@p0,'pagi')", Date.Today.AddDays(1).AddHours(8))
    End Sub

    ''' <summary>
    ''' Adds one parcel with status '01'; every parcel gets AG02 as receiving agent, and a recipient
    ''' name and address built from its number, e.g. 'Siti P1' and 'Jl. P1'.
    ''' </summary>
    Public Sub Paket(db As TestDb, no As String, agen As String, dest As String, tgl As Date, Optional sj As String = Nothing, Optional biaya As Decimal = 40000D)
        ' Nothing for sj is swapped for DBNull so the parameter binds SQL NULL, which leaves the
        ' parcel off any note; biaya fills both cost columns.
        db.Exec("INSERT INTO Process_PengirimanPaket (NoPengiriman, TglPengiriman, TipeCustomer, NamaCustomer, NamaPenerima, AlamatPenerima, TelpPenerima, KodeDestinasi, Qty, BeratFinal, PaketKonten, TotalBiayaTanpaAsuransi, TotalBiayaKirim, KodeStatus, KodeAgen, KodeAgenPenerima, NoSuratJalan) " &
                "VALUES (@p0, @p1, 'RETAIL', 'Budi', 'Siti ' || @p0, 'Jl. ' || @p0, '0812', @p2, 1, 2, 'baju', @p4, @p4, '01', @p3, 'AG02', @p5)", no, tgl, dest, agen, biaya, If(sj, CObj(DBNull.Value)))
    End Sub

    ''' <summary>
    ''' Adds a note on trip J1 with Catatan 'fragile'; konfirmasi sets StatusKonfirmasi, while
    ''' StatusKonfirmasiKenek is always 'No'.
    ''' </summary>
    Public Sub Sj(db As TestDb, no As String, tgl As Date, dest As String, pembuat As String, penerima As String, Optional konfirmasi As String = "No")
        db.Exec("INSERT INTO Process_SuratJalan (NoSuratJalan, TglSuratJalan, KodeDestinasi, KodePerjalanan, KodeAgenPembuat, KodeAgenPenerima, Catatan, StatusKonfirmasiKenek, StatusKonfirmasi) VALUES (@p0, @p1, @p2, 'J1', @p3, @p4, 'fragile', 'No', @p5)", no, tgl, dest, pembuat, penerima, konfirmasi)
    End Sub

End Module

Public Class SuratJalanTests

    <Fact>
    Public Sub DestinasiSuratJalanListsReceivingAgentsOfDestinationsWithWaitingParcels()
        Using db As New TestDb()
            SuratJalanSeed.Base(db)
            ' Only P1 is waiting: P2 already carries note SJX and P3 was sent by another agent, so
            ' DP01 and DP03 must not appear.
            SuratJalanSeed.Paket(db, "P1", "AG01", "DP02", Date.Now)
            SuratJalanSeed.Paket(db, "P2", "AG01", "DP01", Date.Now, "SJX")
            SuratJalanSeed.Paket(db, "P3", "AG09", "DP03", Date.Now)
            Dim r = New Service1().DestinasiSuratJalan("AG01", "u1", TestDb.Auth, TestDb.Code)
            ' AG04 also serves DP02 but does not accept parcels, so the single expected row pairs
            ' DP02 with AG02.
            Assert.Equal({"DP02 Solo AG02 Agen Solo"}, r.Select(Function(x) x.KodeDestinasi & " " & x.DestinationPoint & " " & x.KodeAgen & " " & x.NamaAgen).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub JadwalTersediaSuratJalanListsComingTripsThroughPickupAndDestination()
        Using db As New TestDb()
            SuratJalanSeed.Base(db)
            db.Exec("INSERT INTO Administration_City (KodeKota, NamaKota) VALUES ('JKT','Jakarta'), ('SOC','Surakarta')")
            db.Exec("INSERT INTO Administration_BusType (KodeTipeBus, NamaTipeBus) VALUES ('EXE','Executive 20')")
            db.Exec("INSERT INTO Administration_RuteLayanan (KodeRute, KodeTipeBus, Origin, Destination) VALUES ('R1','EXE','JKT','SOC'), ('R2','EXE','JKT','SOC')")
            db.Exec("INSERT INTO Administration_RuteLayanan_Pickup (KodeRutePickup, KodeRute, KodePickup) VALUES ('RP1','R1','PK01'), ('RP2','R2','PK01')")
            db.Exec("INSERT INTO Administration_RuteLayanan_Destination (KodeRuteDestinasi, KodeRute, KodeDestinasi) VALUES ('RD1','R1','DP02'), ('RD2','R2','DP03')")
            db.Exec("INSERT INTO Administration_Employee (KodeKaryawan, Nama) VALUES ('D1','Joko')")
            ' J0 left yesterday and J2 runs on R2, whose only destination is DP03, so only J1 from
            ' Base should come back for PK01 to DP02.
            db.Exec("INSERT INTO Process_Jadwal (KodePerjalanan, KodeRute, WaktuKeberangkatan) VALUES ('J0','R1',@p0), ('J2','R2',@p1)", Date.Today.AddDays(-1), Date.Today.AddDays(1))
            SuratJalanSeed.Sj(db, "SJ1", Date.Now, "DP02", "AG01", "AG02")
            SuratJalanSeed.Sj(db, "SJ2", Date.Now, "DP02", "AG03", "AG02")
            SuratJalanSeed.Paket(db, "P1", "AG01", "DP02", Date.Now, "SJ1")
            SuratJalanSeed.Paket(db, "P2", "AG01", "DP02", Date.Now, "SJ1")
            ' P3 rides the same trip on SJ2 but was made by AG03; the expected QtyPaket of 2
            ' counts only AG01's parcels P1 and P2.
            SuratJalanSeed.Paket(db, "P3", "AG03", "DP02", Date.Now, "SJ2")
            Dim r = New Service1().JadwalTersediaSuratJalan("AG01", "DP02", "u1", TestDb.Auth, TestDb.Code)
            Dim j = Assert.Single(r)
            ' Departure is expected as dd-MMM-yyyy HH:mm text; the driver name comes from employee
            ' D1 and Catatan from the trip row.
            Assert.Equal({"J1", Date.Today.AddDays(1).AddHours(8).ToString("dd-MMM-yyyy HH:mm"), "Jakarta", "Surakarta", "Executive 20", "B 1 AA", "Joko", "pagi", "2"},
                         {j.KodePerjalanan, j.WaktuKeberangkatan, j.Origin, j.Destination, j.NamaTipeBus, j.NoPlatKendaraan, j.NamaDriver, j.Catatan, CStr(j.QtyPaket)})
        End Using
    End Sub

    <Fact>
    Public Sub DataPengirimanTersediaSuratJalanListsTheAgentsParcelsNotOnANote()
        Using db As New TestDb()
            SuratJalanSeed.Base(db)
            SuratJalanSeed.Paket(db, "P1", "AG01", "DP02", Date.Now.AddHours(-2))
            SuratJalanSeed.Paket(db, "P2", "AG01", "DP02", Date.Now.AddHours(-1), biaya:=55000D)
            ' P3 is already on a note, P4 goes to DP03 and P5 belongs to AG03, so all three are
            ' expected to be left out.
            SuratJalanSeed.Paket(db, "P3", "AG01", "DP02", Date.Now, "SJ1")
            SuratJalanSeed.Paket(db, "P4", "AG01", "DP03", Date.Now)
            SuratJalanSeed.Paket(db, "P5", "AG03", "DP02", Date.Now)
            SuratJalanSeed.Paket(db, "M1", "AG01", "DP02", Date.Now.AddHours(-3))
            ' M1 loses its final weight to show that a parcel without BeratFinal is still listed.
            db.Exec("UPDATE Process_PengirimanPaket SET BeratFinal = NULL WHERE NoPengiriman = 'M1'")
            Dim r = New Service1().DataPengirimanTersediaSuratJalan("AG01", "DP02", "u1", TestDb.Auth, TestDb.Code)
            ' Expected newest first: P2 (one hour ago), P1 (two hours), M1 (three hours).
            Assert.Equal({"P2", "P1", "M1"}, r.Select(Function(x) x.NoPengiriman).ToArray())
            ' KoliAkhir is expected to equal the seeded Qty of 1, and TotalBiayaKirim the 55000
            ' passed as biaya.
            Assert.Equal({"Siti P2", "Solo", "55000", "1"}, {r(0).NamaPenerima, r(0).DestinationPoint, CStr(r(0).TotalBiayaKirim), CStr(r(0).KoliAkhir)})
        End Using
    End Sub

    <Fact>
    Public Sub InputSuratJalanPutsParcelsOnTheNoteWithStatus02AndTracking()
        Using db As New TestDb()
            SuratJalanSeed.Base(db)
            SuratJalanSeed.Paket(db, "P1", "AG01", "DP02", Date.Now)
            SuratJalanSeed.Paket(db, "P2", "AG01", "DP02", Date.Now)
            SuratJalanSeed.Paket(db, "P3", "AG01", "DP02", Date.Now)
            ' P4 is AG03's parcel; naming it in the order must not move it onto AG01's note.
            SuratJalanSeed.Paket(db, "P4", "AG03", "DP02", Date.Now)
            Dim svc As New Service1()
            Dim r = svc.InputSuratJalanPengirimanPaket(New InputSuratJalanPengirimanPaket With {.KodeDestinasi = "DP02", .KodePerjalanan = "J1", .KodeAgenPenerima = "AG02", .Catatan = "hati-hati",
                .NoPengiriman = New List(Of String) From {"P1", "P2", "P4"}, .Lintang = "-6.2", .Bujur = "106.9", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code})
            ' Note numbers are SJ, the maker agent taken from the signed-in user (AG01), the date
            ' as yyMMdd and a three-digit daily counter starting at 001.
            Dim no As String = "SJAG01" & Date.Now.ToString("yyMMdd") & "001"
            Assert.Equal({CommonCode._Success, no}, {r.Result, r.NoSuratJalan})
            ' The new note keeps both confirmation flags at 'No' and records the user id in CB.
            Assert.Equal("DP02|J1|AG01|AG02|hati-hati|No|No|u1", db.Scalar("SELECT KodeDestinasi||'|'||KodePerjalanan||'|'||KodeAgenPembuat||'|'||KodeAgenPenerima||'|'||Catatan||'|'||StatusKonfirmasiKenek||'|'||StatusKonfirmasi||'|'||CB FROM Process_SuratJalan WHERE NoSuratJalan=@p0", no))
            ' P1 and P2 move to status 02 with the note number; P3 (not listed) and P4 (another
            ' agent's) stay at 01 with no note.
            Assert.Equal("P1 02 " & no & ",P2 02 " & no & ",P3 01 ,P4 01 ", db.Scalar("SELECT group_concat(NoPengiriman||' '||KodeStatus||' '||COALESCE(NoSuratJalan,''), ',') FROM (SELECT * FROM Process_PengirimanPaket ORDER BY NoPengiriman)"))
            ' One tracking row per moved parcel, its Catatan reading 'Surat Jalan : ' plus the
            ' number, and its Lintang taken from the request.
            Assert.Equal("P1 02 Surat Jalan : " & no & " -6.2,P2 02 Surat Jalan : " & no & " -6.2", db.Scalar("SELECT group_concat(NoPengiriman||' '||KodeStatus||' '||Catatan||' '||Lintang, ',') FROM Process_Tracking"))
            ' Once on a note a parcel drops out of the available list, leaving only P3.
            Assert.Equal({"P3"}, svc.DataPengirimanTersediaSuratJalan("AG01", "DP02", "u1", TestDb.Auth, TestDb.Code).Select(Function(x) x.NoPengiriman).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub SuratJalanNumbersCountUpPerDay()
        Using db As New TestDb()
            SuratJalanSeed.Base(db)
            Dim today As String = "SJAG01" & Date.Now.ToString("yyMMdd")
            ' Yesterday's 007 and AG02's 009 of today must not count; only AG01's notes of today
            ' set the counter.
            SuratJalanSeed.Sj(db, "SJAG01" & Date.Now.AddDays(-1).ToString("yyMMdd") & "007", Date.Now.AddDays(-1), "DP02", "AG01", "AG02")
            SuratJalanSeed.Sj(db, today & "003", Date.Now, "DP02", "AG01", "AG02")
            SuratJalanSeed.Sj(db, "SJAG02" & Date.Now.ToString("yyMMdd") & "009", Date.Now, "DP01", "AG02", "AG01")
            Dim p As New InputSuratJalanPengirimanPaket With {.KodeDestinasi = "DP02", .KodePerjalanan = "J1", .KodeAgenPenerima = "AG02", .NoPengiriman = New List(Of String), .Lintang = "0", .Bujur = "0", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code}
            ' Today's highest is 003, so the next note is 004; an empty parcel list still creates
            ' a note, so the second call gives 005.
            Assert.Equal(today & "004", New Service1().InputSuratJalanPengirimanPaket(p).NoSuratJalan)
            Assert.Equal(today & "005", New Service1().InputSuratJalanPengirimanPaket(p).NoSuratJalan)
        End Using
    End Sub

    <Fact>
    Public Sub PrintSuratJalanGivesTheNoteItsParcelsAndWhichNoteOfTheDayItIs()
        Using db As New TestDb()
            SuratJalanSeed.Base(db)
            Dim t As Date = Date.Today.AddHours(9)
            ' Only notes of the same day, maker and destination count toward SJYangKe: SJ-A is
            ' from yesterday, SJ-C goes to DP03 and SJ-D is made by AG03.
            SuratJalanSeed.Sj(db, "SJ-A", t.AddDays(-1), "DP02", "AG01", "AG02")
            SuratJalanSeed.Sj(db, "SJ-B", t, "DP02", "AG01", "AG02")
            SuratJalanSeed.Sj(db, "SJ-C", t, "DP03", "AG01", "AG03")
            SuratJalanSeed.Sj(db, "SJ-D", t, "DP02", "AG03", "AG02")
            SuratJalanSeed.Sj(db, "SJ-E", t.AddHours(1), "DP02", "AG01", "AG02")
            SuratJalanSeed.Paket(db, "P1", "AG01", "DP02", t, "SJ-E")
            SuratJalanSeed.Paket(db, "P2", "AG01", "DP02", t, "SJ-E")
            SuratJalanSeed.Paket(db, "P3", "AG01", "DP02", t, "SJ-B")
            Dim svc As New Service1()
            Dim r = svc.PrintSuratJalanPengiriman("SJ-E", "u1", TestDb.Auth, TestDb.Code)
            ' SJ-E at 10:00 follows SJ-B at 09:00, giving SJYangKe 2; JumlahSTT counts its two
            ' parcels P1 and P2, and CatatanJadwal is the trip note 'pagi'.
            Assert.Equal({CommonCode._Success, "SJ-E", t.AddHours(1).ToString("dd-MMM-yyyy HH:mm"), "Solo", "J1", "Executive", "B 1 AA", "pagi", "Agen Pulo", "Agen Solo", "fragile", "2", "2"},
                         {r.Result, r.NoSuratJalan, r.TglSuratJalan, r.DestinationPoint, r.KodePerjalanan, r.TipeBus, r.NoPlatKendaraan, r.CatatanJadwal, r.AgenPembuat, r.AgenPenerima, r.CatatanSuratJalan, CStr(r.JumlahSTT), CStr(r.SJYangKe)})
            ' Parcel order is not checked here, so the lines are sorted before comparing.
            Assert.Equal({"P1 Siti P1 Jl. P1", "P2 Siti P2 Jl. P2"}, r.DaftarPengirimanDiSJ.Select(Function(x) x.NoPengiriman & " " & x.NamaPenerima & " " & x.AlamatPenerima).OrderBy(Function(x) x).ToArray())
            ' SJ-B is the first matching note of the day.
            Assert.Equal(1, svc.PrintSuratJalanPengiriman("SJ-B", "u1", TestDb.Auth, TestDb.Code).SJYangKe)
            Dim notFound = svc.PrintSuratJalanPengiriman("SJ-X", "u1", TestDb.Auth, TestDb.Code)
            Assert.Equal({CommonCode._Failed, "No Surat Jalan tidak ditemukan"}, {notFound.Result, notFound.Message})
        End Using
    End Sub

    <Fact>
    Public Sub DaftarSuratJalanMasukKeluarListsOpenAndRecentlyConfirmedNotes()
        Using db As New TestDb()
            SuratJalanSeed.Base(db)
            ' AG01 makes K1 to K4; K2, confirmed five days ago, should drop out, while K1, just as
            ' old, stays because it is still unconfirmed.
            SuratJalanSeed.Sj(db, "K1", Date.Now.AddDays(-5), "DP02", "AG01", "AG02")
            SuratJalanSeed.Sj(db, "K2", Date.Now.AddDays(-5), "DP02", "AG01", "AG02", "Yes")
            SuratJalanSeed.Sj(db, "K3", Date.Now.AddDays(-1), "DP03", "AG01", "AG03", "Yes")
            SuratJalanSeed.Sj(db, "K4", Date.Now, "DP02", "AG01", "AG02")
            ' M1 and M2 are sent to AG01, but M2 was confirmed three days ago and X1 does not
            ' involve AG01, so only M1 is expected as incoming.
            SuratJalanSeed.Sj(db, "M1", Date.Now, "DP01", "AG02", "AG01")
            SuratJalanSeed.Sj(db, "M2", Date.Now.AddDays(-3), "DP01", "AG03", "AG01", "Yes")
            SuratJalanSeed.Sj(db, "X1", Date.Now, "DP03", "AG02", "AG03")
            Dim r = New Service1().DaftarSuratJalanMasukKeluar("u1", TestDb.Auth, TestDb.Code)
            ' Expected order puts the open notes first, newest first (K4 then K1), then K3,
            ' confirmed yesterday.
            Assert.Equal({"K4", "K1", "K3"}, r.SuratJalanKeluar.Select(Function(x) x.NoSuratJalan).ToArray())
            Assert.Equal({"M1"}, r.SuratJalanMasuk.Select(Function(x) x.NoSuratJalan).ToArray())
            ' Agents are shown as the name with the code in brackets, and the destination by its
            ' name.
            Assert.Equal({"Agen Pulo [AG01]", "Agen Yogya [AG03]", "Yogya", "Yes"}, {r.SuratJalanKeluar(2).AgenPembuat, r.SuratJalanKeluar(2).AgenPenerima, r.SuratJalanKeluar(2).DestinasiPoint, r.SuratJalanKeluar(2).StatusKonfirmasi})
        End Using
    End Sub

    <Fact>
    Public Sub WrongAuthenticationOrCodeGetsTheEmptyOrFailedResult()
        Using db As New TestDb()
            SuratJalanSeed.Base(db)
            SuratJalanSeed.Paket(db, "P1", "AG01", "DP02", Date.Now)
            Dim svc As New Service1()
            ' A bad Authentication gives an empty list here rather than an error.
            Assert.Empty(svc.DestinasiSuratJalan("AG01", "u1", "bad", TestDb.Code))
            Dim r = svc.InputSuratJalanPengirimanPaket(New InputSuratJalanPengirimanPaket With {.KodeDestinasi = "DP02", .KodePerjalanan = "J1", .KodeAgenPenerima = "AG02",
                .NoPengiriman = New List(Of String) From {"P1"}, .Lintang = "0", .Bujur = "0", .UserId = "u1", .Authentication = "bad", .Code = TestDb.Code})
            ' Input fails with no note number and, as the count below checks, writes no note.
            Assert.Equal({CommonCode._Failed, Nothing}, {r.Result, r.NoSuratJalan})
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM Process_SuratJalan"))
            ' For DaftarSuratJalanMasukKeluar a bad password, a bad code and an unknown user each
            ' leave SuratJalanKeluar as Nothing.
            Assert.Null(svc.DaftarSuratJalanMasukKeluar("u1", "bad", TestDb.Code).SuratJalanKeluar)
            Assert.Null(svc.DaftarSuratJalanMasukKeluar("u1", TestDb.Auth, "wrong").SuratJalanKeluar)
            Assert.Null(svc.DaftarSuratJalanMasukKeluar("nobody", TestDb.Auth, TestDb.Code).SuratJalanKeluar)
            Assert.Equal(CommonCode._Failed, svc.PrintSuratJalanPengiriman("SJ1", "u1", TestDb.Auth, "wrong").Result)
        End Using
    End Sub

End Class
