''' <summary>
''' Tests the SuratJalan confirmation endpoints of Service1 against two notes that Seed creates from
''' AG01, acting as crew member KN01 or agent AG02 through the TestDb constructor. The crew
''' confirmation moves the note's parcels to status 03 with a crew commission. The receiving agent's
''' confirmation moves them to 04 with a receiving commission. Both write Process_Tracking rows and
''' mark the note, after which SuratJalanInformation refuses that party. Further tests cover handing
''' a note to another crew member, the three-day confirmation lists and refusal on bad credentials,
''' with parcels of the untouched note SJ2 checked to stay at status 01.
''' </summary>
Public Class KonfirmasiSuratJalanTests

    ''' <summary>
    ''' The day part of confirmation numbers: "KK" or "KF", the employee code, yyMMdd, then a
    ''' three-digit sequence.
    ''' </summary>
    Private Shared ReadOnly Today As String = Date.Now.ToString("yyMMdd")

    ''' <summary>Base rows, SJ1 (AG01 → AG02: P1 40000, P2 55000) and SJ2 (AG01 → AG03: P3).</summary>
    Private Shared Sub Seed(db As TestDb)
        SuratJalanSeed.Base(db)
        SuratJalanSeed.Sj(db, "SJ1", Date.Now, "DP02", "AG01", "AG02")
        SuratJalanSeed.Sj(db, "SJ2", Date.Now, "DP03", "AG01", "AG03")
        SuratJalanSeed.Paket(db, "P1", "AG01", "DP02", Date.Now, "SJ1")
        ' Only P2 gets an explicit value of 55000. P1 and P3 use the helper's default, which the
        ' commission figures below treat as 40000.
        SuratJalanSeed.Paket(db, "P2", "AG01", "DP02", Date.Now, "SJ1", 55000D)
        SuratJalanSeed.Paket(db, "P3", "AG01", "DP03", Date.Now, "SJ2")
    End Sub

    Private Shared Function Kenek(noSj As String, user As String, Optional auth As String = TestDb.Auth) As InputKonfirmasiSuratJalanKenek
        ' JumlahSTT 2 matches SJ1's two parcels. The optional auth lets the last test send a wrong
        ' password.
        Return New InputKonfirmasiSuratJalanKenek With {.NoSuratJalan = noSj, .JumlahSTT = 2, .Catatan = "ok", .Lintang = "-6.5", .Bujur = "110.1", .UserId = user, .Authentication = auth, .Code = TestDb.Code}
    End Function

    Private Shared Function Agen(noSj As String, user As String) As InputKonfirmasiSuratJalanPaket
        Return New InputKonfirmasiSuratJalanPaket With {.NoSuratJalan = noSj, .JumlahSTT = 2, .Catatan = "lengkap", .Lintang = "-7.5", .Bujur = "110.8", .UserId = user, .Authentication = TestDb.Auth, .Code = TestDb.Code}
    End Function

    Private Shared Sub User(db As TestDb, id As String, employee As String, profile As String)
        ' Adds an active, unsuspended web user whose password is TestDb.Auth. This lets a second
        ' identity, such as agent u2, call the service in the same database.
        db.Exec("INSERT INTO Security_WebUser (UserId, Password, EmployeeCode, UserProfileId, Suspended, Active) VALUES (@p0, @p1, @p2, @p3, 'No', 'Yes')", id, TestDb.Auth, employee, profile)
    End Sub

    Private Shared Function Parcels(db As TestDb, columns As String) As String
        ' The columns argument is raw SQL appended to each parcel number. In SQLite, concatenating
        ' with NULL gives NULL and group_concat skips NULLs, which is why callers wrap nullable
        ' columns in COALESCE.
        Return CStr(db.Scalar("SELECT group_concat(x, ',') FROM (SELECT NoPengiriman||' '||" & columns & " AS x FROM Process_PengirimanPaket ORDER BY NoPengiriman)"))
    End Function

    <Fact>
    Public Sub SuratJalanInformationGivesTheNoteAndItsParcels()
        Using db As New TestDb("KN01", "Kenek")
            Seed(db)
            Dim r = New Service1().SuratJalanInformation("SJ1", "u1", TestDb.Auth, TestDb.Code)
            ' Agents come back as "Name [code]", and JumlahSTT is the note's two parcels.
            Assert.Equal({CommonCode._Success, "SJ1", "Solo", "J1", "Agen Pulo [AG01]", "Agen Solo [AG02]", "No", "2"},
                         {r.Result, r.DetailSuratJalan.NoSuratJalan, r.DetailSuratJalan.DestinasiPoint, r.DetailSuratJalan.KodePerjalanan, r.DetailSuratJalan.AgenPembuat, r.DetailSuratJalan.AgenPenerima, r.DetailSuratJalan.StatusKonfirmasi, CStr(r.DetailSuratJalan.JumlahSTT)})
            ' Sorted in the test because the service's row order is not part of the contract
            ' checked here.
            Assert.Equal({"P1 Siti P1 baju", "P2 Siti P2 baju"}, r.DaftarDataPengirimanDiSJ.Select(Function(x) x.NoPengiriman & " " & x.NamaPenerima & " " & x.PaketKonten).OrderBy(Function(x) x).ToArray())
            Assert.Equal("No SJ SJ9 tidak ditemukan. Periksa kembali data", New Service1().SuratJalanInformation("SJ9", "u1", TestDb.Auth, TestDb.Code).Message)
        End Using
    End Sub

    <Fact>
    Public Sub AgentCannotCheckItsOwnNoteNorAnotherAgentsNote()
        Using db As New TestDb("AG02", "Agent")
            Seed(db)
            ' SJ3 is created by AG02 itself. SJ1 is addressed to AG02 and SJ2 to AG03, so only SJ1
            ' is open to this agent.
            SuratJalanSeed.Sj(db, "SJ3", Date.Now, "DP01", "AG02", "AG01")
            Dim svc As New Service1()
            Assert.Equal(CommonCode._Success, svc.SuratJalanInformation("SJ1", "u1", TestDb.Auth, TestDb.Code).Result)
            Dim own = svc.SuratJalanInformation("SJ3", "u1", TestDb.Auth, TestDb.Code)
            Assert.Equal({CommonCode._Failed, "Tidak bisa konfirmasi Surat Jalan punya diri sendiri"}, {own.Result, own.Message})
            Dim other = svc.SuratJalanInformation("SJ2", "u1", TestDb.Auth, TestDb.Code)
            Assert.Equal({CommonCode._Failed, "No SJ SJ2 bukan untuk Agen Anda"}, {other.Result, other.Message})
        End Using
    End Sub

    <Fact>
    Public Sub ANoteConfirmedOnceIsRefusedTheSecondTime()
        Using db As New TestDb("KN01", "Kenek")
            Seed(db)
            User(db, "u2", "AG02", "Agent")
            Dim svc As New Service1()
            Assert.Equal(CommonCode._Success, svc.InputKonfirmasiSuratJalanKenek(Kenek("SJ1", "u1")).Result)
            ' After the crew confirmation, the same crew member is told the note is already
            ' confirmed.
            Assert.Equal("No SJ SJ1 sudah dikonfirmasi sebelumnya", svc.SuratJalanInformation("SJ1", "u1", TestDb.Auth, TestDb.Code).Message)
            ' The agent's check is separate from the crew's, so u2 can still open and confirm SJ1.
            Assert.Equal(CommonCode._Success, svc.SuratJalanInformation("SJ1", "u2", TestDb.Auth, TestDb.Code).Result)
            Assert.Equal(CommonCode._Success, svc.InputKonfirmasiSuratJalanPaket(Agen("SJ1", "u2")).Result)
            Dim r = svc.SuratJalanInformation("SJ1", "u2", TestDb.Auth, TestDb.Code)
            ' Once the agent has confirmed, the agent is refused as well.
            Assert.Equal({CommonCode._Failed, "No SJ SJ1 sudah dikonfirmasi sebelumnya"}, {r.Result, r.Message})
        End Using
    End Sub

    <Fact>
    Public Sub InputKonfirmasiKenekTakesTheParcelsWithTheCrewCommission()
        Using db As New TestDb("KN01", "Kenek")
            Seed(db)
            db.Config("PersentaseKomisiKenek", "2.5")
            ' Today's highest is 002 and yesterday's is 009, yet the next number is 003. The
            ' sequence counts only today's numbers for this crew member.
            db.Exec("INSERT INTO Process_KonfirmasiSuratJalan_Kenek (NoKonfirmasiKenek, NoSuratJalan, KodeKenek) VALUES (@p0, 'SJ0', 'KN01'), (@p1, 'SJ0', 'KN01')", "KKKN01" & Today & "002", "KKKN01" & Date.Now.AddDays(-1).ToString("yyMMdd") & "009")
            Dim no As String = "KKKN01" & Today & "003"
            Dim r = New Service1().InputKonfirmasiSuratJalanKenek(Kenek("SJ1", "u1"))
            Assert.Equal({CommonCode._Success, "", no}, {r.Result, r.Message, r.NoKonfirmasiKenek})
            Assert.Equal("SJ1 2 ok KN01 u1", db.Scalar("SELECT NoSuratJalan||' '||QtyPaket||' '||Catatan||' '||KodeKenek||' '||CB FROM Process_KonfirmasiSuratJalan_Kenek WHERE NoKonfirmasiKenek=@p0", no))
            ' Commission at 2.5%: 40000 × 2.5% = 1000 for P1 and 55000 × 2.5% = 1375 for P2. P3,
            ' on SJ2, keeps status 01 with every new field empty, so it reads "P3 01" followed by
            ' blanks.
            Assert.Equal("P1 03 KN01 " & no & " 2.5 1000 u1,P2 03 KN01 " & no & " 2.5 1375 u1,P3 01     ", Parcels(db, "KodeStatus||' '||COALESCE(KodeKenek,'')||' '||COALESCE(NoKonfirmasiKenek,'')||' '||COALESCE(PersenKomisiKenek,'')||' '||COALESCE(NilaiKomisiKenek,'')||' '||COALESCE(MB,'')"))
            ' Tracking rows are written only for the confirmed note's parcels, each citing the
            ' confirmation number.
            Assert.Equal("P1 03 No Konfirmasi Kenek : " & no & ",P2 03 No Konfirmasi Kenek : " & no, db.Scalar("SELECT group_concat(NoPengiriman||' '||KodeStatus||' '||Catatan, ',') FROM Process_Tracking"))
            Assert.Equal("SJ1 Yes,SJ2 No", db.Scalar("SELECT group_concat(NoSuratJalan||' '||StatusKonfirmasiKenek, ',') FROM Process_SuratJalan"))
        End Using
    End Sub

    <Fact>
    Public Sub PemindahanSuratJalanKenekHandsTheNoteToAnotherCrewMember()
        Using db As New TestDb("KN01", "Kenek")
            Seed(db)
            ' Both notes start as confirmed by KN01, with their parcels linked to KK1 and KK2.
            db.Exec("INSERT INTO Process_KonfirmasiSuratJalan_Kenek (NoKonfirmasiKenek, NoSuratJalan, KodeKenek) VALUES ('KK1', 'SJ1', 'KN01'), ('KK2', 'SJ2', 'KN01')")
            db.Exec("UPDATE Process_PengirimanPaket SET KodeKenek = 'KN01', NoKonfirmasiKenek = CASE NoSuratJalan WHEN 'SJ1' THEN 'KK1' ELSE 'KK2' END")
            Dim r = New Service1().PemindahanSuratJalanKenek(New PemindahanSuratJalanKenek With {.NoSuratJalan = "SJ1", .KodeKenekAwal = "KN01", .KodeKenekBaru = "KN02", .Lintang = "1", .Bujur = "2", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code})
            Assert.Equal({CommonCode._Success, ""}, {r.Result, r.Message})
            ' Only SJ1's confirmation moves to KN02, stamped with u1 as MB. KK2 is untouched, so
            ' its MB is empty.
            Assert.Equal("KK1 KN02 u1,KK2 KN01 ", db.Scalar("SELECT group_concat(NoKonfirmasiKenek||' '||KodeKenek||' '||COALESCE(MB,''), ',') FROM Process_KonfirmasiSuratJalan_Kenek"))
            Assert.Equal("P1 KN02 u1,P2 KN02 u1,P3 KN01 ", Parcels(db, "KodeKenek||' '||COALESCE(MB,'')"))
            ' The handover adds a status-03 tracking row naming the new crew member for each of
            ' SJ1's parcels.
            Assert.Equal("P1 03 Pindah Kenek. Diganti oleh : KN02,P2 03 Pindah Kenek. Diganti oleh : KN02", db.Scalar("SELECT group_concat(NoPengiriman||' '||KodeStatus||' '||Catatan, ',') FROM Process_Tracking"))
        End Using
    End Sub

    <Fact>
    Public Sub PemindahanIsRefusedForAReceivedNoteOrAnotherCrewMembersNote()
        Using db As New TestDb("KN01", "Kenek")
            Seed(db)
            ' SJ1 already has an agent receipt. SJ2's confirmation belongs to KN03, not the
            ' KodeKenekAwal KN01. SJ9 does not exist. Each case hits a different refusal.
            db.Exec("INSERT INTO Process_KonfirmasiSuratJalan_Kenek (NoKonfirmasiKenek, NoSuratJalan, KodeKenek) VALUES ('KK1', 'SJ1', 'KN01'), ('KK2', 'SJ2', 'KN03')")
            db.Exec("INSERT INTO Process_KonfirmasiSuratJalan (NoKonfirmasiSuratJalan, NoSuratJalan, KodeAgenPenerima) VALUES ('KF1', 'SJ1', 'AG02')")
            Dim svc As New Service1()
            Dim p As New PemindahanSuratJalanKenek With {.NoSuratJalan = "SJ1", .KodeKenekAwal = "KN01", .KodeKenekBaru = "KN02", .Lintang = "1", .Bujur = "2", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code}
            Assert.Equal("No Surat Jalan tidak bisa dipindahkan lagi karena sudah diterima oleh Agen Tujuan", svc.PemindahanSuratJalanKenek(p).Message)
            p.NoSuratJalan = "SJ2"
            Assert.Equal("Kode Kenek tidak cocok. Silahkan periksa kembali", svc.PemindahanSuratJalanKenek(p).Message)
            p.NoSuratJalan = "SJ9"
            Assert.Equal("No Surat Jalan tidak ditemukan. Silahkan periksa kembali", svc.PemindahanSuratJalanKenek(p).Message)
            ' None of the refused handovers changed a crew code or wrote a tracking row.
            Assert.Equal("KK1 KN01,KK2 KN03", db.Scalar("SELECT group_concat(NoKonfirmasiKenek||' '||KodeKenek, ',') FROM Process_KonfirmasiSuratJalan_Kenek"))
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM Process_Tracking"))
        End Using
    End Sub

    <Fact>
    Public Sub DaftarKonfirmasiSuratJalanKenekListsTheLastThreeDays()
        Using db As New TestDb("KN01", "Kenek")
            Seed(db)
            ' KK1 is 3 days old, KK2 is current, KK3 is 5 days old, and KK4 belongs to KN02. The
            ' expected KK2, KK1 shows newest first, with 3 days inside the window and 5 days
            ' outside.
            db.Exec("INSERT INTO Process_KonfirmasiSuratJalan_Kenek (NoKonfirmasiKenek, TglKonfirmasiKenek, NoSuratJalan, QtyPaket, Catatan, KodeKenek) VALUES " &
                    "('KK1', @p0, 'SJ1', 2, 'a', 'KN01'), ('KK2', @p1, 'SJ2', 1, 'b', 'KN01'), ('KK3', @p2, 'SJ1', 2, 'c', 'KN01'), ('KK4', @p0, 'SJ2', 1, 'd', 'KN02')",
                    Date.Now.AddDays(-3), Date.Now, Date.Now.AddDays(-5))
            Dim r = New Service1().DaftarKonfirmasiSuratJalanKenek("KN01", "u1", TestDb.Auth, TestDb.Code)
            Assert.Equal({"KK2", "KK1"}, r.Select(Function(x) x.NoKonfirmasiKenek).ToArray())
            ' The first row, KK2, is filled in from SJ2 and its related trip, bus and agents.
            Assert.Equal({"SJ2", "1", "b", "Yogya", "J1", "B 1 AA", "KN01", "Agen Pulo [AG01]", "Agen Yogya [AG03]"},
                         {r(0).NoSuratJalan, CStr(r(0).JumlahSTT), r(0).Catatan, r(0).DestinationPoint, r(0).KodePerjalanan, r(0).NoPlatKendaraan, r(0).KodeKenek, r(0).AgenPembuatSJ, r(0).AgenPenerimaSJ})
        End Using
    End Sub

    <Fact>
    Public Sub InputKonfirmasiSuratJalanPaketReceivesTheParcelsWithTheAgentsCommission()
        Using db As New TestDb("AG02", "Agent")
            Seed(db)
            ' The first agent confirmation of the day gets sequence 001.
            Dim no As String = "KFAG02" & Today & "001"
            Dim r = New Service1().InputKonfirmasiSuratJalanPaket(Agen("SJ1", "u1"))
            Assert.Equal({CommonCode._Success, "", no}, {r.Result, r.Message, r.NoKonfirmasiSuratJalan})
            Assert.Equal("SJ1 2 lengkap AG02 u1", db.Scalar("SELECT NoSuratJalan||' '||QtyPaket||' '||Catatan||' '||KodeAgenPenerima||' '||CB FROM Process_KonfirmasiSuratJalan WHERE NoKonfirmasiSuratJalan=@p0", no))
            ' Commission at 12.5%: 40000 × 12.5% = 5000 for P1 and 55000 × 12.5% = 6875 for P2. P3
            ' stays at 01.
            Assert.Equal("P1 04 " & no & " 12.5 5000,P2 04 " & no & " 12.5 6875,P3 01   ", Parcels(db, "KodeStatus||' '||COALESCE(NoKonfirmasiSuratJalan,'')||' '||COALESCE(PersenKomisiPenerimaan,'')||' '||COALESCE(NilaiKomisiPenerimaan,'')"))
            Assert.Equal("P1 04 No Konfirmasi Agen : " & no & ",P2 04 No Konfirmasi Agen : " & no, db.Scalar("SELECT group_concat(NoPengiriman||' '||KodeStatus||' '||Catatan, ',') FROM Process_Tracking"))
            Assert.Equal("SJ1 Yes,SJ2 No", db.Scalar("SELECT group_concat(NoSuratJalan||' '||StatusKonfirmasi, ',') FROM Process_SuratJalan"))
        End Using
    End Sub

    <Fact>
    Public Sub DaftarKonfirmasiSuratJalanAgenListsTheLastThreeDays()
        Using db As New TestDb("AG02", "Agent")
            Seed(db)
            ' KF1 is 2 days old, KF2 is current, KF3 is 4 days old, and KF4 is for AG03. Only KF2
            ' and KF1 fall within the window, newest first.
            db.Exec("INSERT INTO Process_KonfirmasiSuratJalan (NoKonfirmasiSuratJalan, TglKonfirmasi, NoSuratJalan, QtyPaket, Catatan, KodeAgenPenerima) VALUES " &
                    "('KF1', @p0, 'SJ1', 2, 'a', 'AG02'), ('KF2', @p1, 'SJ1', 2, 'b', 'AG02'), ('KF3', @p2, 'SJ1', 2, 'c', 'AG02'), ('KF4', @p1, 'SJ2', 1, 'd', 'AG03')",
                    Date.Now.AddDays(-2), Date.Now, Date.Now.AddDays(-4))
            Dim r = New Service1().DaftarKonfirmasiSuratJalanAgen("AG02", "u1", TestDb.Auth, TestDb.Code)
            Assert.Equal({"KF2", "KF1"}, r.Select(Function(x) x.NoKonfirmasiSuratJalan).ToArray())
            Assert.Equal({"SJ1", "2", "b", "Solo", "J1", "B 1 AA", "AG02", "Agen Pulo [AG01]", "Agen Solo [AG02]"},
                         {r(0).NoSuratJalan, CStr(r(0).JumlahSTT), r(0).Catatan, r(0).DestinationPoint, r(0).KodePerjalanan, r(0).NoPlatKendaraan, r(0).KodeAgen, r(0).AgenPembuatSJ, r(0).AgenPenerimaSJ})
        End Using
    End Sub

    <Fact>
    Public Sub WrongAuthenticationGetsTheFailedResultAndWritesNothing()
        Using db As New TestDb("KN01", "Kenek")
            Seed(db)
            Dim svc As New Service1()
            Dim r = svc.InputKonfirmasiSuratJalanKenek(Kenek("SJ1", "u1", "bad"))
            Assert.Equal({CommonCode._Failed, Nothing}, {r.Result, r.NoKonfirmasiKenek})
            Assert.Equal(CommonCode._Failed, svc.SuratJalanInformation("SJ1", "u1", "bad", TestDb.Code).Result)
            Assert.Empty(svc.DaftarKonfirmasiSuratJalanKenek("KN01", "u1", "bad", TestDb.Code))
            ' Two failing identities: the right user with a wrong code, and an unknown user with
            ' the right code.
            For Each who In {({"u1", "wrong"}), ({"nobody", TestDb.Code})}
                Dim k = Kenek("SJ1", who(0))
                k.Code = who(1)
                Assert.Equal(CommonCode._Failed, svc.InputKonfirmasiSuratJalanKenek(k).Result)
                Assert.Equal(CommonCode._Failed, svc.SuratJalanInformation("SJ1", who(0), TestDb.Auth, who(1)).Result)
                Assert.Equal(CommonCode._Failed, svc.PemindahanSuratJalanKenek(New PemindahanSuratJalanKenek With {.NoSuratJalan = "SJ1", .KodeKenekAwal = "KN01", .KodeKenekBaru = "KN02", .UserId = who(0), .Authentication = TestDb.Auth, .Code = who(1)}).Result)
                Assert.Empty(svc.DaftarKonfirmasiSuratJalanKenek("KN01", who(0), TestDb.Auth, who(1)))
                Assert.Empty(svc.DaftarKonfirmasiSuratJalanAgen("AG02", who(0), TestDb.Auth, who(1)))
            Next
            ' Not one of the failed calls wrote a confirmation or moved P1 off status 01.
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM Process_KonfirmasiSuratJalan_Kenek"))
            Assert.Equal("01", db.Scalar("SELECT KodeStatus FROM Process_PengirimanPaket WHERE NoPengiriman='P1'"))
        End Using
    End Sub

End Class
