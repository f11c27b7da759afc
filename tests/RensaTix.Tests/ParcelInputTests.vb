''' <summary>Parcel input, lists, print and B2B customers. The signed-in user is agent AG0007.</summary>
Public Class ParcelInputTests

    Private Shared ReadOnly Today As String = Date.Now.ToString("yyMMdd")

    ''' <summary>
    ''' Builds a database whose signed-in agent is AG0007, with the master rows the service joins
    ''' for names. These are two agents with commission percentages 10 and 20, one pickup point, one
    ''' destination, a parcel product flagged P, a motorcycle product flagged M and one service.
    ''' </summary>
    Private Shared Function Seed() As TestDb
        Dim db As New TestDb("AG0007")
        db.Exec("INSERT INTO Administration_Agent (KodeAgen, NamaAgen, PersenPengirimanPaket, CB, CO) VALUES ('AG0007', 'Agen Tujuh', 10, 'x', '2024-01-01'), ('AG0008', 'Agen Delapan', 20, 'x', '2024-01-01')")
        db.Exec("INSERT INTO Administration_PickupPoint (KodePickup, PickupPoint, AlamatPickupPoint, CB, CO) VALUES ('PP01', 'Pulogadung', '', 'x', '2024-01-01')")
        db.Exec("INSERT INTO Administration_DestinationPoint (KodeDestinasi, DestinationPoint) VALUES ('DP01', 'Cirebon')")
        db.Exec("INSERT INTO Administration_Produk (KodeProduk, NamaProduk, Flag) VALUES ('PAKET', 'Paket', 'P'), ('MTR1', 'Motor Kecil', 'M')")
        db.Exec("INSERT INTO Administration_Layanan (KodeLayanan, NamaLayanan) VALUES ('REG', 'Reguler')")
        Return db
    End Function

    ''' <summary>
    ''' Inserts a consignment row straight into the table, without going through the service. Route,
    ''' customer and money columns are fixed: base cost 10000, discounts 4000 at 10 and 2000 at 5,
    ''' total 141500. Nothing passed for koli or final weight is stored as NULL.
    ''' </summary>
    Private Shared Sub Ship(db As TestDb, no As String, tgl As Date, tipe As String, agen As String, penerima As String, produk As String, qty As Integer, koli As Object, beratFinal As Object)
        db.Exec("INSERT INTO Process_PengirimanPaket (NoPengiriman, TglPengiriman, TipeCustomer, KodeCustomer, NamaCustomer, AlamatCustomer, TelpCustomer, PIC, NamaPenerima, AlamatPenerima, TelpPenerima,
                 KodePickup, KodeDestinasi, KodeProduk, KodeLayanan, PaketKonten, Qty, Koli, Berat, Panjang, Lebar, Tinggi, BeratFinal, Asuransi, NilaiBarang, BiayaAsuransi, BiayaKirimDasar,
                 PersenDiskon, Diskon, PersenDiskonSpesial, DiskonSpesial, TotalBiayaKirim, KodeStatus, KodeAgen, KodeAgenPenerima)
                 VALUES (@p0, @p1, @p2, 'C1', 'Budi', 'Jl. A', '0811', 'Ani', 'Sari', 'Jl. B', '0812', 'PP01', 'DP01', @p3, 'REG', 'Baju', @p4, @p5, 4, 50, 40, 45, @p6, 'Yes', 1150000, 7300, 10000,
                 10, 4000, 5, 2000, 141500, '01', @p7, @p8)", no, tgl, tipe, produk, qty, If(koli, DBNull.Value), If(beratFinal, DBNull.Value), agen, penerima)
    End Sub

    Private Shared Function Paket(Optional auth As String = TestDb.Auth) As InputPengirimanPaket
        Return New InputPengirimanPaket With {.UserId = "u1", .Authentication = auth, .Code = TestDb.Code, .TipeCustomer = "Retail", .NamaCustomer = "Budi", .AlamatCustomer = "Jl. A",
            .TelpCustomer = "0811", .NamaPenerima = "Sari", .AlamatPenerima = "Jl. B", .TelpPenerima = "0812", .KodePickup = "PP01", .KodeDestinasi = "DP01", .KodeProduk = "PAKET",
            .KodeLayanan = "REG", .PaketKonten = "Baju", .Qty = 2, .Berat = 4, .Panjang = 50, .Lebar = 40, .Tinggi = 45, .BeratDimensi = 15, .BeratFinal = 15, .Asuransi = "Yes",
            .NilaiBarang = 1150000, .BiayaAsuransi = 7300, .BiayaKirimDasar = 10000, .TotalBiayaTanpaAsuransi = 123400, .TotalBiayaKirim = 131000, .KodeAgenPenerima = "AG0008",
            .Lintang = "-6.2", .Bujur = "106.8"}
    End Function

    <Fact>
    Public Sub InputPengirimanPaketNumbersTheConsignmentAndTracksIt()
        Using db = Seed()
            ' These two rows must not advance AG0007's sequence for today: one of AG0007 dated
            ' yesterday (0005) and one of AG0008 dated today (0009). The first new number is still
            ' 0001, so the sequence counts per creating agent and per day.
            Ship(db, "PG0007" & Date.Now.AddDays(-1).ToString("yyMMdd") & "0005", Date.Now.AddDays(-1), "Retail", "AG0007", "AG0008", "PAKET", 1, Nothing, 1)
            Ship(db, "PG0008" & Today & "0009", Date.Now, "Retail", "AG0008", "AG0007", "PAKET", 1, Nothing, 1)
            Dim svc As New Service1()
            Dim r = svc.InputPengirimanPaket(Paket())
            Assert.Equal({"Success", "", "PG0007" & Today & "0001"}, {r.Result, r.Message, r.NoPengiriman})
            ' A second identical request gets 0002, so the count includes the row stored by the
            ' first call.
            Assert.Equal("PG0007" & Today & "0002", svc.InputPengirimanPaket(Paket()).NoPengiriman)
            ' status 01, the agent's 10% commission of 123400 rounded to 12500, zero Koli stored as NULL
            Assert.Equal("01|AG0007|10|12500|AG0008|AG0007|1|4|15|1150000", db.Scalar("SELECT KodeStatus || '|' || KodeAgen || '|' || PersenKomisiPengiriman || '|' || NilaiKomisiPengiriman || '|' || KodeAgenPenerima || '|' || CB || '|' ||
                (Koli IS NULL) || '|' || Berat || '|' || BeratFinal || '|' || NilaiBarang FROM Process_PengirimanPaket WHERE NoPengiriman = @p0", r.NoPengiriman))
            ' Exactly one tracking row is written. Its note joins "Diterima Agen " with the
            ' creating agent's name, its coordinates come from the request, and its CB holds the
            ' agent code, not the request's UserId.
            Assert.Equal("1|01|Diterima Agen Agen Tujuh|-6.2|106.8|AG0007", db.Scalar("SELECT COUNT(*) || '|' || KodeStatus || '|' || Catatan || '|' || Lintang || '|' || Bujur || '|' || CB FROM Process_Tracking WHERE NoPengiriman = @p0", r.NoPengiriman))
        End Using
    End Sub

    <Fact>
    Public Sub InputPengirimanMotorLeavesWeightAndSizeAsSent()
        Using db = Seed()
            ' An existing row of today numbered 0003 makes the motorcycle 0004, so parcels and
            ' motorcycles share one daily sequence per agent.
            Ship(db, "PG0007" & Today & "0003", Date.Now, "Retail", "AG0007", "AG0008", "PAKET", 1, Nothing, 1)
            ' Unlike the parcel request, this one carries no recipient, koli, quantity, weight or
            ' size.
            Dim p As New InputPengirimanMotor With {.UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code, .TipeCustomer = "Retail", .NamaCustomer = "Budi", .AlamatCustomer = "Jl. A",
                .TelpCustomer = "0811", .Email = "b@x", .KodePickup = "PP01", .KodeDestinasi = "DP01", .KodeProduk = "MTR1", .KodeLayanan = "REG", .PaketKonten = "Vario", .Asuransi = "Yes",
                .NilaiBarang = 20000000, .BiayaAsuransi = 45000, .PersenDiskon = 0, .BiayaKirimDasar = 500000, .TotalBiayaTanpaAsuransi = 500000, .TotalBiayaKirim = 545000,
                .KodeAgenPenerima = "AG0008", .Lintang = "-6.2", .Bujur = "106.8"}
            Dim r = New Service1().InputPengirimanMotor(p)
            Assert.Equal({"Success", "PG0007" & Today & "0004"}, {r.Result, r.NoPengiriman})
            ' the request has no koli, weight or size: those columns stay NULL; Qty defaults to 1; the money columns hold the request's values
            Assert.Equal(1L, db.Scalar("SELECT COUNT(*) FROM Process_PengirimanPaket WHERE NoPengiriman = @p0 AND Koli IS NULL AND PengaliKoli IS NULL AND FlagKoli IS NULL AND Berat IS NULL
                AND Panjang IS NULL AND Lebar IS NULL AND Tinggi IS NULL AND BeratDimensi IS NULL AND BeratFinal IS NULL", r.NoPengiriman))
            ' The recipient name and phone are filled from the customer's own. The commission
            ' 50000 is AG0007's 10 percent of the 500000 total before insurance.
            Assert.Equal("1|20000000|45000|500000|545000|Budi|0811|01|50000", db.Scalar("SELECT Qty || '|' || NilaiBarang || '|' || BiayaAsuransi || '|' || BiayaKirimDasar || '|' || TotalBiayaKirim || '|' ||
                NamaPenerima || '|' || TelpPenerima || '|' || KodeStatus || '|' || NilaiKomisiPengiriman FROM Process_PengirimanPaket WHERE NoPengiriman = @p0", r.NoPengiriman))
            ' The motorcycle path writes the same first tracking status and note as the parcel
            ' path.
            Assert.Equal("01|Diterima Agen Agen Tujuh", db.Scalar("SELECT KodeStatus || '|' || Catatan FROM Process_Tracking WHERE NoPengiriman = @p0", r.NoPengiriman))
        End Using
    End Sub

    <Fact>
    Public Sub TodaysParcelsAndMotorcyclesOfTheAgent()
        Using db = Seed()
            ' Six rows surround today's list for AG0007. A and B are its parcels of today (B is
            ' B2B with 3 koli and no final weight), C is its motorcycle, D is its parcel of
            ' yesterday, and E and F were created by AG0008.
            Ship(db, "A", Date.Today.AddMinutes(1), "Retail", "AG0007", "AG0008", "PAKET", 2, Nothing, 15)
            Ship(db, "B", Date.Today.AddMinutes(2), "B2B", "AG0007", "AG0008", "PAKET", 0, 3, Nothing)
            Ship(db, "C", Date.Today.AddMinutes(3), "Retail", "AG0007", "AG0008", "MTR1", 1, Nothing, Nothing)
            Ship(db, "D", Date.Today.AddDays(-1), "Retail", "AG0007", "AG0008", "PAKET", 1, Nothing, 1)
            Ship(db, "E", Date.Today.AddMinutes(4), "Retail", "AG0008", "AG0007", "PAKET", 1, Nothing, 1)
            Ship(db, "F", Date.Today.AddMinutes(5), "Retail", "AG0008", "AG0007", "MTR1", 1, Nothing, Nothing)
            Dim svc As New Service1()
            Dim paket = svc.PengirimanPaketHariIni("AG0007", "u1", TestDb.Auth, TestDb.Code)
            ' Only A and B come back: C is excluded by its product flag, D by its date and E by
            ' its creating agent. B, two minutes past midnight, precedes A, one minute past, so
            ' the newest comes first.
            Assert.Equal({"B", "A"}, paket.Select(Function(x) x.NoPengiriman))
            Dim b = paket(0)
            ' Names come from the pickup, destination, product and agent tables, and the date is
            ' shown as dd-MMM-yyyy HH:mm.
            Assert.Equal({"B2B", "Pulogadung", "Cirebon", "Paket", "Agen Tujuh", "Agen Delapan", Date.Today.AddMinutes(2).ToString("dd-MMM-yyyy HH:mm")},
                         {b.TipeCustomer, b.PickupPoint, b.DestinationPoint, b.NamaProduk, b.NamaAgenPembuat, b.NamaAgenPenerima, b.TglPengiriman})
            ' For the B2B row, KoliAkhir is its 3 koli and the NULL final weight comes back as 0,
            ' while A keeps its 15.
            Assert.Equal({3D, 0D, 141500D, 15D}, {CDec(b.KoliAkhir), b.BeratFinal, b.TotalBiayaKirim, paket(1).BeratFinal})
            ' the motorcycle list ignores the KodeAgen parameter and uses the signed-in agent
            Dim motor = svc.PengirimanMotorHariIni("AG0008", "u1", TestDb.Auth, TestDb.Code)
            Assert.Equal({"C"}, motor.Select(Function(x) x.NoPengiriman))
            ' For a retail motorcycle, KoliAkhir is the quantity, 1.
            Assert.Equal({"Motor Kecil", "1"}, {motor(0).NamaProduk, CStr(motor(0).KoliAkhir)})
        End Using
    End Sub

    <Fact>
    Public Sub HistoryFiltersByDateAgentAndCustomerType()
        Using db = Seed()
            ' These rows test a March window. R1 and R2 involve AG0007 as creator or receiver
            ' inside the range. R3 is in April, R4 is between two other agents, and R5 at 23:00 on
            ' 29 February falls just before the start date.
            Ship(db, "R1", #3/5/2024 9:00#, "Retail", "AG0007", "AG0008", "PAKET", 1, Nothing, 1)
            Ship(db, "R2", #3/10/2024 9:00#, "B2B", "AG0008", "AG0007", "PAKET", 0, 2, 5)
            Ship(db, "R3", #4/1/2024 9:00#, "Retail", "AG0007", "AG0008", "PAKET", 1, Nothing, 1)
            Ship(db, "R4", #3/6/2024 9:00#, "Retail", "AG0008", "AG0009", "PAKET", 1, Nothing, 1)
            Ship(db, "R5", #2/29/2024 23:00#, "B2B", "AG0007", "AG0008", "PAKET", 0, 1, 1)
            Dim svc As New Service1()
            Dim riwayatNos = Function(tipe As String) svc.PengirimanPaketRiwayat("AG0007", tipe, "2024-03-01", "2024-03-31", "u1", TestDb.Auth, TestDb.Code).Select(Function(x) x.NoPengiriman).ToArray()
            ' With "all", both types come back, including R2, which AG0007 only receives; the
            ' agent filter therefore matches either the creating or the receiving agent.
            Assert.Equal({"R1", "R2"}, riwayatNos("all"))
            Assert.Equal({"R1"}, riwayatNos("Retail"))
            ' The lowercase "b2b" still selects the row stored as "B2B".
            Assert.Equal({"R2"}, riwayatNos("b2b"))
            ' An unknown type selects nothing rather than falling back to all rows.
            Assert.Empty(riwayatNos("other"))
            Dim r2 = svc.PengirimanPaketRiwayat("AG0007", "b2b", "2024-03-01", "2024-03-31", "u1", TestDb.Auth, TestDb.Code)(0)
            ' R2's creator is AG0008 and its receiver AG0007. Its KoliAkhir is its 2 koli and its
            ' final weight is 5.
            Assert.Equal({"Agen Delapan", "Agen Tujuh", "2", "5"}, {r2.NamaAgenPembuat, r2.NamaAgenPenerima, CStr(r2.KoliAkhir), CStr(r2.BeratFinal)})
        End Using
    End Sub

    <Fact>
    Public Sub PrintPengirimanPaketGivesTheAgentsConsignmentNote()
        Using db = Seed()
            ' The disclaimer printed on the note is read from this configuration entry.
            db.Config("DisclaimerPengirimanPaket", "Barang pecah belah tanpa garansi")
            Ship(db, "P1", #3/5/2024 9:30#, "Retail", "AG0007", "AG0008", "PAKET", 2, Nothing, 15)
            Ship(db, "P2", #3/5/2024 9:40#, "B2B", "AG0007", "AG0008", "PAKET", 0, 3, 12)
            Ship(db, "P3", #3/5/2024 9:50#, "Retail", "AG0008", "AG0007", "PAKET", 1, Nothing, 1)
            Dim svc As New Service1()
            Dim r = svc.PrintPengirimanPaket("P1", "u1", TestDb.Auth, TestDb.Code)
            ' Dimensi is built from the stored length, width and height, 50, 40 and 45. Both agent
            ' codes are returned next to their names.
            Assert.Equal({"Success", "P1", #3/5/2024 9:30#.ToString("dd-MMM-yyyy HH:mm"), "Retail", "C1", "Budi", "0811", "Ani", "Sari", "Jl. B", "0812", "Pulogadung", "Cirebon",
                          "50 x 40 x 45", "Paket", "Baju", "Reguler", "Yes", "AG0007", "Agen Tujuh", "AG0008", "Agen Delapan", "Barang pecah belah tanpa garansi"},
                         {r.Result, r.NoPengiriman, r.TglPengiriman, r.TipeCustomer, r.KodeCustomer, r.NamaCustomer, r.TelpCustomer, r.PIC, r.NamaPenerima, r.AlamatPenerima, r.TelpPenerima,
                          r.PickupPoint, r.DestinationPoint, r.Dimensi, r.Produk, r.PaketKonten, r.Layanan, r.Asuransi, r.KodeAgenPembuat, r.AgenPembuat, r.KodeAgenPenerima, r.AgenPenerima,
                          r.DisclaimerPengirimanPaket})
            ' For a retail row, QtyOrKoli is the quantity 2. The discount amounts and percentages
            ' are the stored 4000 at 10 and 2000 at 5, not recomputed.
            Assert.Equal({15D, 2D, 7300D, 141500D, 4000D, 10D, 2000D, 5D}, {r.BeratFinal, CDec(r.QtyOrKoli), r.BiayaAsuransi, r.TotalBiayaKirim, CDec(r.BesarDiskonUmum), CDec(r.PersenDiskonUmum), CDec(r.BesarDiskonSpesial), CDec(r.PersenDiskonSpesial)})
            Assert.Equal(3, svc.PrintPengirimanPaket("P2", "u1", TestDb.Auth, TestDb.Code).QtyOrKoli)   ' B2B prints the koli
            Dim other = svc.PrintPengirimanPaket("P3", "u1", TestDb.Auth, TestDb.Code)
            ' P3 exists but was created by AG0008, so the signed-in AG0007 gets the same failure
            ' as for an unknown number.
            Assert.Equal({"Failed", "No Pengiriman (No STT) tidak ditemukan"}, {other.Result, other.Message})
        End Using
    End Sub

    ''' <summary>
    ''' Adds three customers of AG0007 and one of AG0008 numbered 0009. Of AG0007's customers, the
    ''' second has NULL email, tag and PIC, and the third is Non Aktif.
    ''' </summary>
    Private Shared Sub Customers(db As TestDb)
        db.Exec("INSERT INTO Administration_CustomerB2B (KodeCustomer, Nama, Alamat, Telp, Email, KodeAgen, Tag, Status, PIC, CB, CO) VALUES
            ('CSAG00070001', 'PT Satu', 'Jl. 1', '021', 'a@x', 'AG0007', 'T1', 'Aktif', 'Ani', 'u1', '2024-01-01'),
            ('CSAG00070002', 'PT Dua', 'Jl. 2', '022', NULL, 'AG0007', NULL, 'Aktif', NULL, 'u1', '2024-02-01'),
            ('CSAG00070003', 'PT Tiga', 'Jl. 3', '023', 'c@x', 'AG0007', 'T3', 'Non Aktif', 'Cici', 'u1', '2024-03-01'),
            ('CSAG00080009', 'PT Lain', 'Jl. 9', '029', 'z@x', 'AG0008', 'T9', 'Aktif', 'Zaki', 'u2', '2024-03-01')")
    End Sub

    <Fact>
    Public Sub CustomerB2BListGivesTheAgentsActiveCustomers()
        Using db = Seed()
            Customers(db)
            Dim list = New Service1().CustomerB2BList("AG0007", "u1", TestDb.Auth, TestDb.Code)
            ' Only AG0007's active customers are listed, with the one created in February before
            ' the one created in January.
            Assert.Equal({"CSAG00070002", "CSAG00070001"}, list.Select(Function(x) x.KodeCustomer))
            ' The NULL email, PIC and tag come back as empty strings.
            Assert.Equal({"PT Dua", "Jl. 2", "022", "", "", "", "AG0007"}, {list(0).Nama, list(0).Alamat, list(0).Telp, list(0).Email, list(0).PIC, list(0).Tag, list(0).KodeAgen})
            Assert.Equal({"a@x", "Ani", "T1"}, {list(1).Email, list(1).PIC, list(1).Tag})
        End Using
    End Sub

    <Fact>
    Public Sub InsertCustomerB2BCountsUpTheAgentsNumber()
        Using db = Seed()
            Customers(db)
            Dim svc As New Service1()
            Dim p As New InsertCustomerB2B With {.UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code, .Nama = "PT Baru", .Alamat = "Jl. 4", .Telp = "024", .Email = "d@x", .Tag = "T4"}
            Dim r = svc.InsertCustomerB2B(p)
            ' The next code is "CS", the agent code and a four-digit sequence. AG0007's highest is
            ' 0003, counted even though that customer is Non Aktif, so this one is 0004; AG0008's
            ' 0009 is ignored.
            Assert.Equal({"Success", "", "CSAG00070004"}, {r.Result, r.Message, r.KodeCustomer})
            Assert.Equal("CSAG00070005", svc.InsertCustomerB2B(p).KodeCustomer)
            ' In SQLite a NULL inside a || chain makes the whole result NULL, so getting a string
            ' here shows PIC is stored as an empty string. Status starts as Aktif and CB is the
            ' request's UserId.
            Assert.Equal("PT Baru|Jl. 4|024|d@x|AG0007|T4|Aktif||u1", db.Scalar("SELECT Nama || '|' || Alamat || '|' || Telp || '|' || Email || '|' || KodeAgen || '|' || Tag || '|' || Status || '|' || PIC || '|' || CB FROM Administration_CustomerB2B WHERE KodeCustomer = 'CSAG00070004'"))
        End Using
    End Sub

    <Fact>
    Public Sub EditCustomerB2BOnlyForTheOwningAgent()
        Using db = Seed()
            Customers(db)
            Dim svc As New Service1()
            Dim p As New EditCustomerB2B With {.UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code, .KodeCustomer = "CSAG00070001", .Nama = "PT Satu Baru", .Alamat = "Jl. 11",
                .Telp = "0211", .Email = "a2@x", .Tag = "T11", .PIC = "Budi"}
            Dim r = svc.EditCustomerB2B(p)
            Assert.Equal({"Success", ""}, {r.Result, r.Message})
            ' All editable fields change, MB records the UserId and the status stays Aktif.
            Assert.Equal("PT Satu Baru|Jl. 11|0211|a2@x|T11|Budi|u1|Aktif", db.Scalar("SELECT Nama || '|' || Alamat || '|' || Telp || '|' || Email || '|' || Tag || '|' || PIC || '|' || MB || '|' || Status FROM Administration_CustomerB2B WHERE KodeCustomer = 'CSAG00070001'"))
            p.KodeCustomer = "CSAG00080009"
            r = svc.EditCustomerB2B(p)
            Assert.Equal({"Failed", "Gagal perbaharui data Customer. Periksa kembali isi data"}, {r.Result, r.Message})
            Assert.Equal("PT Lain", db.Scalar("SELECT Nama FROM Administration_CustomerB2B WHERE KodeCustomer = 'CSAG00080009'"))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteCustomerB2BDeactivatesOnlyTheOwnersCustomer()
        Using db = Seed()
            Customers(db)
            Dim svc As New Service1()
            Dim p As New DeleteCustomerB2B With {.UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code, .KodeCustomer = "CSAG00070002"}
            Assert.Equal("Success", svc.DeleteCustomerB2B(p).Result)
            p.KodeCustomer = "CSAG00080009"
            ' A delete of another agent's customer fails and leaves that customer Aktif.
            Dim r = svc.DeleteCustomerB2B(p)
            Assert.Equal({"Failed", "Gagal hapus data Customer. Periksa kembali isi data"}, {r.Result, r.Message})
            Assert.Equal("Non Aktif|Aktif", db.Scalar("SELECT (SELECT Status FROM Administration_CustomerB2B WHERE KodeCustomer = 'CSAG00070002') || '|' || (SELECT Status FROM Administration_CustomerB2B WHERE KodeCustomer = 'CSAG00080009')"))
        End Using
    End Sub

    <Fact>
    Public Sub WrongAuthenticationOrCodeChangesNothing()
        Using db = Seed()
            Customers(db)
            Dim svc As New Service1()
            Dim r = svc.InputPengirimanPaket(Paket("wrong"))
            Assert.Equal({"Failed", Nothing}, {r.Result, r.NoPengiriman})
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM Process_PengirimanPaket"))
            Assert.Empty(svc.CustomerB2BList("AG0007", "u1", "wrong", TestDb.Code))   ' a wrong Code throws here (And after AndAlso reads the unread user)
        End Using
    End Sub

End Class
