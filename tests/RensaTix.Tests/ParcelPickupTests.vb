''' <summary>Parcel pickup by the consignee, tracking and overdue lists.</summary>
Public Class ParcelPickupTests

    ''' <summary>
    ''' One image string is sent both as the signature and as the photo of every pickup.
    ''' </summary>
    Private Const Png As String = "iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAYAAAAfFcSJAAAADUlEQVR42mP8z8DwHwAFBQIAX8jx0gAAAABJRU5ErkJggg=="

    ''' <summary>Agents AG01 (the user's) and AG02, status names, and a confirmation of yesterday (KF1) and of today (KF2).</summary>
    Private Shared Function NewDb() As TestDb
        ' No agent is passed here; the tests treat AG01 as the signed-in agent. KF1 is confirmed
        ' yesterday at 08:00 and KF2 now, which is what splits parcels into overdue and not yet
        ' overdue.
        Dim db As New TestDb()
        db.Exec("INSERT INTO Administration_Agent (KodeAgen, NamaAgen, CB, CO) VALUES ('AG01', 'Agen Satu', 'x', '2024-01-01'), ('AG02', 'Agen Dua', 'x', '2024-01-01')")
        db.Exec("INSERT INTO Administration_Status (KodeStatus, NamaStatus) VALUES ('01', 'Diterima Agen'), ('03', 'Dibawa Kenek'), ('04', 'Tiba di Agen Tujuan'), ('05', 'Diterima Penerima')")
        db.Exec("INSERT INTO Process_KonfirmasiSuratJalan (NoKonfirmasiSuratJalan, TglKonfirmasi, NoSuratJalan, KodeAgenPenerima, CB, CO) VALUES ('KF1', @p0, 'SJ1', 'AG01', 'x', @p0), ('KF2', @p1, 'SJ2', 'AG01', 'x', @p1)", Date.Today.AddDays(-1).AddHours(8), Date.Now)
        Return db
    End Function

    ''' <summary>
    ''' Every parcel is sent two days ago at 09:00 with quantity 2, 3 koli and final weight 4.5.
    ''' Passing Nothing for konf stores a NULL confirmation number.
    ''' </summary>
    Private Shared Sub Parcel(db As TestDb, no As String, agenPenerima As String, status As String, Optional konf As String = "KF1", Optional nama As String = "Budi", Optional tipe As String = "Retail", Optional agen As String = "AG02")
        db.Exec("INSERT INTO Process_PengirimanPaket (NoPengiriman, TglPengiriman, TipeCustomer, KodeCustomer, NamaCustomer, AlamatCustomer, TelpCustomer, NamaPenerima, AlamatPenerima, TelpPenerima, KodePickup, KodeDestinasi, KodeProduk, PaketKonten, Qty, Koli, BeratFinal, NilaiBarang, BiayaAsuransi, BiayaKirimDasar, Diskon, TotalBiayaKirim, KodeStatus, KodeAgen, KodeAgenPenerima, NoKonfirmasiSuratJalan, CB, CO) " &
                "VALUES (@p0, @p1, @p2, 'C1', @p3, 'Jl A', '0811', 'Sari', 'Jl B', '0822', 'PK1', 'DS1', 'PAKET', 'Baju', 2, 3, 4.5, 0, 0, 50000, 0, 50000, @p4, @p5, @p6, @p7, 'x', @p1)",
                no, Date.Today.AddDays(-2).AddHours(9), tipe, nama, status, agen, agenPenerima, If(konf, CObj(DBNull.Value)))
    End Sub

    ''' <summary>
    ''' Adds one tracking status at time co with fixed coordinates.
    ''' </summary>
    Private Shared Sub Track(db As TestDb, no As String, status As String, co As Date, Optional catatan As String = "")
        db.Exec("INSERT INTO Process_Tracking (NoPengiriman, KodeStatus, Lintang, Bujur, Catatan, CB, CO) VALUES (@p0, @p1, 1.5, 2.5, @p2, 'x', @p3)", no, status, catatan, co)
    End Sub

    ''' <summary>
    ''' Uses the date format the service returns, so expected dates can be built from the same
    ''' values.
    ''' </summary>
    Private Shared Function Fmt(d As Date) As String
        Return d.ToString("dd-MMM-yyyy HH:mm")
    End Function

    <Fact>
    Public Sub DaftarPengambilanPaketListsTodaysPickupsAtTheAgent()
        Using db = NewDb()
            ' P1 and P2 are picked up today at AG01, P3 was picked up yesterday, P4 is at AG02,
            ' and P5 has only status 04. Only the first two belong in today's list.
            Parcel(db, "P1", "AG01", "05")
            Parcel(db, "P2", "AG01", "05", tipe:="B2B")
            Parcel(db, "P3", "AG01", "05")
            Parcel(db, "P4", "AG02", "05")
            Parcel(db, "P5", "AG01", "04")
            Dim t1 = Date.Today.AddHours(1), t2 = Date.Today.AddHours(2)
            Track(db, "P1", "05", t1, "Paket diterima oleh Sari")
            Track(db, "P2", "05", t2, "Paket diterima oleh Rudi")
            Track(db, "P3", "05", Date.Today.AddDays(-1))
            Track(db, "P4", "05", t1)
            Track(db, "P5", "04", t1)
            Dim r = New Service1().DaftarPengambilanPaket("AG01", "u1", TestDb.Auth, TestDb.Code)
            ' P2 at 02:00 comes before P1 at 01:00, so the newest pickup is first.
            Assert.Equal({"P2", "P1"}, r.Select(Function(x) x.NoPengiriman).ToArray())
            Assert.Equal(3, r(0).QtyOrKoli) ' B2B: KoliAkhir
            Assert.Equal(2, r(1).QtyOrKoli) ' Retail: Qty
            ' The pickup time and note are those of the 05 tracking row, not the parcel's own
            ' dates.
            Assert.Equal(Fmt(t1), r(1).TglPengambilanPaket)
            Assert.Equal("Paket diterima oleh Sari", r(1).CatatanPengambilanPaket)
            ' A wrong authentication yields an empty list rather than an error.
            Assert.Empty(New Service1().DaftarPengambilanPaket("AG01", "u1", "wrong", TestDb.Code))
        End Using
    End Sub

    <Fact>
    Public Sub PaketInformationGivesTheParcelForPickup()
        Using db = NewDb()
            Parcel(db, "P1", "AG01", "04")
            Parcel(db, "P2", "AG01", "04", tipe:="B2B")
            Dim r = New Service1().PaketInformation("P2", "u1", TestDb.Auth, TestDb.Code)
            Assert.Equal(CommonCode._Success, r.Result)
            Assert.Equal("P2", r.DetailPaket.NoPengiriman)
            Assert.Equal("Sari", r.DetailPaket.NamaPenerima)
            ' P2 is B2B, so its QtyOrKoli is its 3 koli instead of the quantity 2.
            Assert.Equal(3, r.DetailPaket.QtyOrKoli)
        End Using
    End Sub

    <Fact>
    Public Sub PaketInformationRefusesUnknownOtherAgentsUnconfirmedAndPickedUpParcels()
        Using db = NewDb()
            ' There is one parcel per refusal: P1 goes to AG02, P2 has no confirmation number, P3
            ' already has status 05, and P9 does not exist.
            Parcel(db, "P1", "AG02", "04")
            Parcel(db, "P2", "AG01", "03", konf:=Nothing)
            Parcel(db, "P3", "AG01", "05")
            Dim svc As New Service1()
            Assert.Equal("No Pengiriman / STT tidak ditemukan. Silahkan periksa kembali", svc.PaketInformation("P9", "u1", TestDb.Auth, TestDb.Code).Message)
            Assert.Equal("No Pengiriman P1 bukan tujuan ke Agen Anda. Silahkan periksa kembali", svc.PaketInformation("P1", "u1", TestDb.Auth, TestDb.Code).Message)
            Assert.Equal("Surat Jalan untuk Pengiriman P2 belum dikonfirmasi terima", svc.PaketInformation("P2", "u1", TestDb.Auth, TestDb.Code).Message)
            Dim r = svc.PaketInformation("P3", "u1", TestDb.Auth, TestDb.Code)
            Assert.Equal(CommonCode._Failed, r.Result)
            Assert.Equal("Paket sudah diambil dan bersatus sudah diterima", r.Message)
        End Using
    End Sub

    ''' <summary>
    ''' Sends a pickup with note KTP and fixed coordinates, signed in as u1, using the same image
    ''' for signature and photo.
    ''' </summary>
    Private Shared Function Pickup(db As TestDb, no As String) As InputPengambilanPaket_Execution
        Return New Service1().InputPengambilanPaket(New InputPengambilanPaket With {.NoPengiriman = no, .NamaPenerima = "Sari", .Catatan = "KTP", .Lintang = "-6.2", .Bujur = "106.8",
            .SignatureBase64String = Png, .FotoBase64String = Png, .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code})
    End Function

    <Fact>
    Public Sub InputPengambilanPaketRecordsThePickupAndSavesThePhotos()
        Using db = NewDb()
            Dim sig = IO.Path.Combine(db.Folder, "sig") & "/", foto = IO.Path.Combine(db.Folder, "foto") & "/"
            IO.Directory.CreateDirectory(sig) : IO.Directory.CreateDirectory(foto)
            db.Config("SignaturePenerimaanPaketUrl", sig)
            db.Config("FotoPenerimaanPaketUrl", foto)
            Parcel(db, "P1", "AG01", "04")
            Parcel(db, "P2", "AG01", "04")
            ' Picking up P1 moves it to status 05 and records u1 as modifier, while P2 keeps
            ' status 04.
            Assert.Equal(CommonCode._Success, Pickup(db, "P1").Result)
            Assert.Equal("05", db.Scalar("SELECT KodeStatus FROM Process_PengirimanPaket WHERE NoPengiriman = 'P1'"))
            Assert.Equal("u1", db.Scalar("SELECT MB FROM Process_PengirimanPaket WHERE NoPengiriman = 'P1'"))
            Assert.Equal("04", db.Scalar("SELECT KodeStatus FROM Process_PengirimanPaket WHERE NoPengiriman = 'P2'"))
            ' The tracking note is "Paket diterima oleh ", the receiver's name, " | " and the
            ' request's note. Here CB is the UserId.
            Assert.Equal("05|Paket diterima oleh Sari | KTP|u1|-6.2", db.Scalar("SELECT KodeStatus || '|' || Catatan || '|' || CB || '|' || Lintang FROM Process_Tracking WHERE NoPengiriman = 'P1'"))
            Assert.True(IO.File.Exists(sig & "P1.jpg"))
            Assert.True(IO.File.Exists(foto & "P1.jpg"))

            ' The photos come back in the tracking; a second pickup is refused.
            Dim t = New Service1().TrackingPengirimanPaket("P1", "u1", TestDb.Auth, TestDb.Code)
            ' The tracking reads the saved files back and encodes their bytes, so both images are
            ' compared with what was written to disk.
            Assert.Equal(Convert.ToBase64String(IO.File.ReadAllBytes(sig & "P1.jpg")), t.SignatureBase64String)
            Assert.Equal(Convert.ToBase64String(IO.File.ReadAllBytes(foto & "P1.jpg")), t.FotoBase64String)
            Assert.NotEqual("", t.FotoBase64String)
            Dim again = Pickup(db, "P1")
            Assert.Equal(CommonCode._Failed, again.Result)
            Assert.StartsWith("Paket sudah diterima sebelumnya pada (", again.Message)
            Assert.Equal(1L, db.Scalar("SELECT COUNT(*) FROM Process_Tracking WHERE NoPengiriman = 'P1'"))

            ' A parcel addressed to another agent is not picked up here.
            Parcel(db, "P3", "AG02", "04")
            ' A parcel for AG02 is refused before anything is written, so its status stays 04.
            Assert.Equal("No Pengiriman P3 bukan tujuan ke Agen Anda. Silahkan periksa kembali", Pickup(db, "P3").Message)
            Assert.Equal("04", db.Scalar("SELECT KodeStatus FROM Process_PengirimanPaket WHERE NoPengiriman = 'P3'"))
        End Using
    End Sub

    <Fact>
    Public Sub TrackingFilterSearchesTheAgentsParcels()
        Using db = NewDb()
            ' The lowercase sender filter "budi" matches the names of P1 and P2 regardless of
            ' case. P3's name also contains it, but neither of its agents is AG01, and P4's name
            ' does not match.
            Parcel(db, "P1", "AG01", "04", nama:="Budi Santoso")
            Parcel(db, "P2", "AG02", "01", nama:="Budiman", agen:="AG01")
            Parcel(db, "P3", "AG02", "01", nama:="Budi Lain")
            Parcel(db, "P4", "AG01", "04", nama:="Ani")
            Dim r = New Service1().TrackingFilter(New TrackingFilter With {.NoPengiriman = "", .TglPengiriman = Date.Today.AddDays(-2).ToString("yyyy-MM-dd"), .NamaPengirim = "budi",
                .TelpPengirim = "", .NamaPenerima = "", .TelpPenerima = "", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code})
            ' The numbers are sorted before comparing, so only membership is checked, not order.
            Assert.Equal({"P1", "P2"}, r.Select(Function(x) x.NoPengiriman).OrderBy(Function(x) x).ToArray())
            Dim p2 = r.Single(Function(x) x.NoPengiriman = "P2")
            ' Agents are shown as the name followed by the code in brackets. P2 was created by
            ' AG01 and goes to AG02.
            Assert.Equal("Agen Satu [AG01]", p2.AgenPengirim)
            Assert.Equal("Agen Dua [AG02]", p2.AgenPenerima)
        End Using
    End Sub

    <Fact>
    Public Sub TrackingPengirimanPaketListsStatusesNewestFirstWithNames()
        Using db = NewDb()
            Parcel(db, "P1", "AG01", "04")
            Parcel(db, "P2", "AG01", "04")
            ' Statuses are inserted out of time order (the 04 row, a day later, before the 03 row,
            ' five hours in), so the assertions show the service sorts them itself.
            Dim t0 = Date.Today.AddDays(-2).AddHours(9)
            Track(db, "P1", "01", t0, "Diterima Agen Agen Dua")
            Track(db, "P1", "04", t0.AddDays(1), "No Konfirmasi Agen : KF1")
            Track(db, "P1", "03", t0.AddHours(5), "No Konfirmasi Kenek : KK1")
            Track(db, "P2", "01", t0)
            Dim r = New Service1().TrackingPengirimanPaket("P1", "u1", TestDb.Auth, TestDb.Code)
            Assert.Equal(CommonCode._Success, r.Result)
            Assert.Equal("Tiba di Agen Tujuan", r.NamaStatus)
            ' Statuses come newest first by time: 04, then 03, then 01. The top one also gives
            ' NamaStatus, and P2's row is not included.
            Assert.Equal({"04 Tiba di Agen Tujuan", "03 Dibawa Kenek", "01 Diterima Agen"}, r.DaftarTrackingStatus.Select(Function(x) x.KodeStatus & " " & x.NamaStatus).ToArray())
            Assert.Equal(Fmt(t0.AddHours(5)), r.DaftarTrackingStatus(1).CO)
            ' With no pickup yet, the photo is an empty string.
            Assert.Equal("", r.FotoBase64String)
            ' For an unknown number, the message is returned in the NoPengiriman field.
            Assert.Equal("No Pengiriman P9 tidak ditemukan", New Service1().TrackingPengirimanPaket("P9", "u1", TestDb.Auth, TestDb.Code).NoPengiriman)
            Assert.Equal(CommonCode._Failed, New Service1().TrackingPengirimanPaket("P1", "u1", TestDb.Auth, "wrong").Result)
        End Using
    End Sub

    <Fact>
    Public Sub DaftarPengirimanBelumDiambilListsParcelsConfirmedBeforeToday()
        Using db = NewDb()
            ' P1 was confirmed yesterday via KF1 and is waiting at AG01. P2 was confirmed today
            ' via KF2, P3 is already picked up and P4 waits at AG02, so only P1 and the B2B P5 are
            ' listed.
            Parcel(db, "P1", "AG01", "04")
            Parcel(db, "P2", "AG01", "04", konf:="KF2")
            Parcel(db, "P3", "AG01", "05")
            Parcel(db, "P4", "AG02", "04")
            Parcel(db, "P5", "AG01", "04", tipe:="B2B")
            Dim r = New Service1().DaftarPengirimanBelumDiambil("AG01", "u1", TestDb.Auth, TestDb.Code)
            Assert.Equal({"P1", "P5"}, r.Select(Function(x) x.NoPengiriman).ToArray())
            Assert.Equal("KF1", r(0).NoKonfirmasiSuratJalan)
            ' The confirmation number and time come from the KF1 row.
            Assert.Equal(Fmt(Date.Today.AddDays(-1).AddHours(8)), r(0).TglKonfirmasi)
            ' As elsewhere, the B2B parcel reports its koli, 3.
            Assert.Equal(3, r(1).QtyOrKoli)
        End Using
    End Sub

End Class
