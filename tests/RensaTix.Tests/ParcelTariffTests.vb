''' <summary>Parcel set-up and tariffs (PengirimanPaketSetting, PengirimanMotorSetting, CekTarifRetail, CekTarifB2B, CekTarifPengirimanMotor).</summary>
Public Class ParcelTariffTests

    ' Agent AG01 (pickup PP01) serves route R1 (pickups PP01, PP02; destinations DP01, DP02); AG02 serves R2.
    ' Destination DP01 has the receiving agents AG02 (newest of the receiving ones), AG03 (does not receive), AG04;
    ' DP02 has none. Trips of R1: J1 (+1 day), J2 (yesterday), J4 (+3 days); J3 runs R2.
    Private Shared Function Seed() As TestDb
        Dim db As New TestDb()
        ' AG01's own pickup PP01 becomes the default pickup in the settings. At DP01, AG03 is the
        ' newest agent but does not receive parcels, which keeps it out of the quotes.
        db.Exec("INSERT INTO Administration_Agent (KodeAgen, NamaAgen, KodePickup, KodeDestinasi, PengirimanPaket, PenerimaanPaket, CO, CB) VALUES
            ('AG01', 'Agen Satu', 'PP01', 'DP09', 'Yes', 'Yes', '2024-01-01', 'x'), ('AG02', 'Agen Dua', 'PP05', 'DP01', 'Yes', 'Yes', '2024-01-02', 'x'),
            ('AG03', 'Agen Tiga', 'PP06', 'DP01', 'Yes', 'No', '2024-02-01', 'x'), ('AG04', 'Agen Empat', 'PP07', 'DP01', 'Yes', 'Yes', '2023-01-01', 'x')")
        db.Exec("INSERT INTO Administration_PickupPoint (KodePickup, PickupPoint, AlamatPickupPoint, CB, CO) VALUES ('PP01', 'Terminal Pulogadung', '', 'x', '2024-01-01'), ('PP02', 'Bekasi', '', 'x', '2024-01-01'), ('PP03', 'Bogor', '', 'x', '2024-01-01')")
        db.Exec("INSERT INTO Administration_DestinationPoint (KodeDestinasi, DestinationPoint) VALUES ('DP01', 'Cirebon'), ('DP02', 'Semarang'), ('DP03', 'Solo')")
        db.Exec("INSERT INTO Administration_AgentRoute (KodeAgen, KodeRute) VALUES ('AG01', 'R1'), ('AG02', 'R2')")
        db.Exec("INSERT INTO Administration_RuteLayanan_Pickup (KodeRutePickup, KodeRute, KodePickup) VALUES ('a', 'R1', 'PP01'), ('b', 'R1', 'PP02'), ('c', 'R2', 'PP03')")
        db.Exec("INSERT INTO Administration_RuteLayanan_Destination (KodeRuteDestinasi, KodeRute, KodeDestinasi) VALUES ('a', 'R1', 'DP01'), ('b', 'R1', 'DP02'), ('c', 'R2', 'DP03'), ('d', 'R2', 'DP01')")
        ' Only R1's cities are in the city table, which gives the "Jakarta - Semarang" label of
        ' its trips.
        db.Exec("INSERT INTO Administration_RuteLayanan (KodeRute, Origin, Destination) VALUES ('R1', 'JKT', 'SMG'), ('R2', 'BGR', 'SLO')")
        db.Exec("INSERT INTO Administration_City (KodeKota, NamaKota) VALUES ('JKT', 'Jakarta'), ('SMG', 'Semarang')")
        db.Exec("INSERT INTO Administration_Bus (KodeBus, TipeBus, NoPlatKendaraan) VALUES ('B1', 'Executive', 'B 1234 CD')")
        ' J2 has already left and J3 runs R2, so quotes on R1 list J1 and J4, in departure order.
        db.Exec("INSERT INTO Process_Jadwal (KodePerjalanan, KodeRute, KodeBus, WaktuKeberangkatan) VALUES (@p0, 'R1', 'B1', @p1), (@p2, 'R1', 'B1', @p3), (@p4, 'R2', 'B1', @p5), (@p6, 'R1', 'B1', @p7)",
                "J1", Date.Today.AddDays(1).AddHours(8), "J2", Date.Today.AddDays(-1), "J3", Date.Today.AddDays(2), "J4", Date.Today.AddDays(3).AddHours(20))
        ' Products flagged P appear in the parcel settings and those flagged M in the motorcycle
        ' settings.
        db.Exec("INSERT INTO Administration_Produk (KodeProduk, NamaProduk, Flag) VALUES ('PAKET', 'Paket', 'P'), ('MTR1', 'Motor Kecil', 'M'), ('DOKUMEN', 'Dokumen', 'P'), ('KARGO', 'Kargo', 'P'), ('MTR2', 'Motor Besar', 'M')")
        ' retail tiers PP01 -> DP01 (REG): 1-10 kg 10000, 11-20 kg 8000, 21+ kg 6000; other pickup / service / product rows around them
        db.Exec("INSERT INTO Administration_PriceListRetail (KodePickup, KodeDestinasi, KodeProduk, KodeLayanan, BeratMin, BeratMax, TarifMinDokumen, HargaPerKg, FlagPrice) VALUES
            ('PP01', 'DP01', 'PAKET', 'REG', 1, 10, 15000, 10000, 'False'), ('PP01', 'DP01', 'PAKET', 'REG', 21, 999, 15000, 6000, 'False'),
            ('PP01', 'DP01', 'PAKET', 'REG', 11, 20, 15000, 8000, 'False'), ('PP02', 'DP01', 'PAKET', 'REG', 1, 999, 15000, 99000, 'False'),
            ('PP01', 'DP01', 'PAKET', 'EKO', 1, 999, 15000, 10100, 'False'), ('PP01', 'DP01', 'KARGO', 'REG', 1, 10, 0, 5000, 'False'),
            ('PP01', 'DP01', 'KARGO', 'REG', 11, 999, 0, 4000, 'False'), ('PP01', 'DP02', 'PAKET', 'REG', 1, 999, 15000, 10000, 'False')")
        ' Insurance is PersentaseAsuransi percent of the goods value plus this admin fee: 0.2
        ' percent of 1150000 is 2300, and adding 5000 gives 7300.
        db.Config("PersentaseAsuransi", "0.2")
        db.Config("BiayaAdminAsuransi", "5000")
        Return db
    End Function

    Private Shared Sub Discounts(db As TestDb)
        ' The 50 percent discount ended yesterday and the 10 percent one runs from yesterday to
        ' tomorrow, so only 10 percent applies today.
        db.Exec("INSERT INTO Administration_Diskon (PersentaseDiskon, TglMulai, TglAkhir) VALUES (50, @p0, @p1), (10, @p2, @p3)",
                Date.Today.AddDays(-30), Date.Today.AddDays(-1), Date.Today.AddDays(-1), Date.Today.AddDays(1))
        db.Exec("INSERT INTO Administration_DiskonSpesial (KodeAgen, PersentaseDiskon, TglMulai, TglAkhir) VALUES ('AG02', 50, @p0, @p1), ('AG01', 5, @p0, @p1)", Date.Today, Date.Today)
    End Sub

    ''' <summary>
    ''' Builds a quote request for one item without insurance, from PP01 to DP01 on REG unless told
    ''' otherwise.
    ''' </summary>
    Private Shared Function Retail(produk As String, berat As Decimal, Optional pickup As String = "PP01", Optional dest As String = "DP01", Optional layanan As String = "REG") As CekTarifRetail
        Return New CekTarifRetail With {.UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code, .KodeProduk = produk, .Berat = berat, .Qty = 1,
            .KodePickup = pickup, .KodeDestinasi = dest, .KodeLayanan = layanan, .Asuransi = "No"}
    End Function

    <Fact>
    Public Sub SettingsListTheAgentsProductsAndRoutePoints()
        Using db = Seed()
            Dim paket = New Service1().PengirimanPaketSetting("u1", TestDb.Auth, TestDb.Code)
            ' The default pickup is the signed-in agent's own pickup point, with its name.
            Assert.Equal({"AG01", "PP01", "Terminal Pulogadung"}, {paket.KodeAgen, paket.KodePickupDefault, paket.PickupDefault})
            Assert.Equal({"PAKET", "DOKUMEN", "KARGO"}, paket.produkList.Select(Function(x) x.KodeProduk))
            ' Only the pickup and destination points of AG01's route R1 are offered; PP03 and DP03
            ' of R2 are not.
            Assert.Equal({"PP02:Bekasi", "PP01:Terminal Pulogadung"}, paket.pickupPointList.Select(Function(x) x.KodePickup & ":" & x.PickupPoint))
            Assert.Equal({"DP01:Cirebon", "DP02:Semarang"}, paket.destinationPointList.Select(Function(x) x.KodeDestinasi & ":" & x.DestinationPoint))
            Dim motor = New Service1().PengirimanMotorSetting("u1", TestDb.Auth, TestDb.Code)
            Assert.Equal({"AG01", "PP01", "Terminal Pulogadung"}, {motor.KodeAgen, motor.KodePickupDefault, motor.PickupDefault})
            Assert.Equal({"MTR1:Motor Kecil", "MTR2:Motor Besar"}, motor.produkList.Select(Function(x) x.KodeProduk & ":" & x.NamaProduk))
            Assert.Equal({"PP02", "PP01"}, motor.pickupPointList.Select(Function(x) x.KodePickup))
            Assert.Equal({"DP01", "DP02"}, motor.destinationPointList.Select(Function(x) x.KodeDestinasi))
        End Using
    End Sub

    <Fact>
    Public Sub CekTarifRetailQuotesAParcel()
        Using db = Seed()
            Discounts(db)
            Dim p = Retail("PAKET", 4)
            p.Panjang = 50 : p.Lebar = 40 : p.Tinggi = 45 : p.Asuransi = "Yes" : p.NilaiBarang = 1150000
            ' The quote is sent with size and insurance, and with both discount kinds seeded.
            Dim r = New Service1().CekTarifRetail(p)
            ' dimensional weight 90000/6000 = 15 kg beats 4 kg: 10 x 10000 (pickup part) + 5 x 8000 (delivery part)
            Assert.Equal({"Success", "", "PAKET", "Paket", "Dapat diskon spesial", "AG02", "Agen Dua"}, {r.Result, r.Message, r.KodeProduk, r.Produk, r.Catatan, r.KodeAgenTujuan, r.AgenTujuan})
            ' BiayaKirimDasar is the per-kg price of the first tier, 10000.
            Assert.Equal({4D, 15D, 15D, 10000D}, {r.Berat, r.BeratDimensi, r.BeratFinal, r.BiayaKirimDasar})
            ' 10% general and 5% agent discount of the delivery part 40000; insurance 0.2% x 1150000 + 5000
            Assert.Equal({10D, 4000D, 5D, 2000D, 7300D}, {r.PersenDiskonUmum, r.NilaiDiskonUmum, r.PersenDiskonSpesial, r.NilaiDiskonSpesial, r.BiayaAsuransi})
            ' 140000 less 4000 and 2000 gives 134000. Adding 7300 insurance gives 141300, which is
            ' rounded to 141500.
            Assert.Equal({134000D, 141500D}, {r.TotalBiayaTanpaAsuransi, r.TotalBiayaKirim})
            Assert.Equal({"J1", "J4"}, r.daftarPerjalananTersediaList.Select(Function(x) x.KodePerjalanan))
            Dim j1 = r.daftarPerjalananTersediaList(0)
            ' A trip shows the origin and destination city names, the departure time, the bus type
            ' and the plate.
            Assert.Equal({"Jakarta - Semarang", Date.Today.AddDays(1).AddHours(8).ToString("dd-MMM-yyyy HH:mm"), "Executive", "B 1234 CD"}, {j1.OriginDestination, j1.WaktuKeberangkatan, j1.TipeBus, j1.NoPlatKendaraan})
        End Using
    End Sub

    <Fact>
    Public Sub CekTarifRetailPricesEachTierAndTheDocumentMinimum()
        Using db = Seed()
            Dim svc As New Service1()
            Assert.Equal(50000D, svc.CekTarifRetail(Retail("PAKET", 5)).TotalBiayaTanpaAsuransi)    ' tier 1 only
            Assert.Equal(140000D, svc.CekTarifRetail(Retail("PAKET", 15)).TotalBiayaTanpaAsuransi)  ' 10 x 10000 + 5 x 8000
            Assert.Equal(210000D, svc.CekTarifRetail(Retail("PAKET", 25)).TotalBiayaTanpaAsuransi)  ' + 10 x 8000 + 5 x 6000
            Dim q = Retail("PAKET", 2) : q.Qty = 3
            Assert.Equal(60000D, svc.CekTarifRetail(q).TotalBiayaTanpaAsuransi)                    ' weight x qty
            Dim d = Retail("PAKET", 10) : d.Qty = 2 : d.Panjang = 50 : d.Lebar = 40 : d.Tinggi = 45
            Assert.Equal(180000D, svc.CekTarifRetail(d).TotalBiayaTanpaAsuransi)                   ' real 2 x 10 kg beats dimensional 15 kg
            ' No price row for DOKUMEN is seeded, yet a price is found. The 15000 equals the
            ' TarifMinDokumen of the PAKET rows.
            Assert.Equal(15000D, svc.CekTarifRetail(Retail("DOKUMEN", 1)).TotalBiayaTanpaAsuransi)  ' document minimum
            Assert.Equal(123000D, svc.CekTarifRetail(Retail("DOKUMEN", 12)).TotalBiayaTanpaAsuransi) ' 15000 + 10 x 10000 + 1 x 8000
        End Using
    End Sub

    <Fact>
    Public Sub CekTarifRetailRoundsTotalsTo500Or1000()
        Using db = Seed()
            Dim svc As New Service1()
            ' 10100 per kg: 10100 -> 10000, 30300 -> 30500, 70700 -> 71000
            Assert.Equal({10000D, 30500D, 71000D}, {1D, 3D, 7D}.Select(Function(b) svc.CekTarifRetail(Retail("PAKET", b, layanan:="EKO")).TotalBiayaTanpaAsuransi))
            Dim p = Retail("PAKET", 1, layanan:="EKO") : p.Asuransi = "Yes" : p.NilaiBarang = 100000   ' 10100 + 5200 = 15300 -> 15500
            ' The total adds insurance to the unrounded 10100, not to the rounded 10000: 10100 +
            ' 5200 = 15300, rounded to 15500.
            Assert.Equal({10000D, 15500D}, {svc.CekTarifRetail(p).TotalBiayaTanpaAsuransi, svc.CekTarifRetail(p).TotalBiayaKirim})
        End Using
    End Sub

    <Fact>
    Public Sub DiscountsOnlyForTheParcelProductAndWithinTheirDates()
        Using db = Seed()
            ' The 10 percent discount starts tomorrow and the 20 percent one ended yesterday, so
            ' no general discount applies today.
            db.Exec("INSERT INTO Administration_Diskon (PersentaseDiskon, TglMulai, TglAkhir) VALUES (10, @p0, @p1), (20, @p2, @p3)",
                    Date.Today.AddDays(1), Date.Today.AddDays(9), Date.Today.AddDays(-9), Date.Today.AddDays(-1))
            db.Exec("INSERT INTO Administration_DiskonSpesial (KodeAgen, PersentaseDiskon, TglMulai, TglAkhir) VALUES ('AG01', 5, @p0, @p0)", Date.Today)
            Dim svc As New Service1()
            Dim paket = svc.CekTarifRetail(Retail("PAKET", 15))
            ' Only the 5 percent special discount applies, giving 2000 on 5 x 8000 = 40000, so
            ' 140000 - 2000 = 138000.
            Assert.Equal({0D, 0D, 5D, 2000D, 138000D}, {paket.PersenDiskonUmum, paket.NilaiDiskonUmum, paket.PersenDiskonSpesial, paket.NilaiDiskonSpesial, paket.TotalBiayaTanpaAsuransi})
            Dim kargo = svc.CekTarifRetail(Retail("KARGO", 15))   ' 10 x 5000 + 5 x 4000, no discount
            Assert.Equal({0D, 0D, 70000D}, {kargo.NilaiDiskonUmum, kargo.NilaiDiskonSpesial, kargo.TotalBiayaTanpaAsuransi})
            ' KARGO gets neither discount and no note, even with AG01's special discount active.
            Assert.Equal("", kargo.Catatan)
        End Using
    End Sub

    <Fact>
    Public Sub CekTarifRetailWithoutPriceListOrDestinationAgent()
        Using db = Seed()
            Dim svc As New Service1()
            Dim noPriceList = svc.CekTarifRetail(Retail("PAKET", 5, pickup:="PP03"))
            ' PP03 has no price row, so the result is Failed, the product and agent are empty, and
            ' the weight and total are zero; the trips are still listed.
            Assert.Equal({"Failed", "Maaf. Price List belum tersedia", "", ""}, {noPriceList.Result, noPriceList.Message, noPriceList.KodeProduk, noPriceList.KodeAgenTujuan})
            Assert.Equal({0D, 0D}, {noPriceList.BeratFinal, noPriceList.TotalBiayaKirim})
            Assert.Equal({"J1", "J4"}, noPriceList.daftarPerjalananTersediaList.Select(Function(x) x.KodePerjalanan))
            ' DP02 has a price row but no agent receiving parcels there. The result is distinct,
            ' the product is kept and the weight 5 is computed, but the total stays 0.
            Dim noAgent = svc.CekTarifRetail(Retail("PAKET", 5, dest:="DP02"))
            Assert.Equal({"Tidak Ada Agen Tujuan", "Belum ada Agent yang meng-handle di Destinasi Point", "PAKET", ""}, {noAgent.Result, noAgent.Message, noAgent.KodeProduk, noAgent.KodeAgenTujuan})
            Assert.Equal({5D, 0D}, {noAgent.BeratFinal, noAgent.TotalBiayaKirim})
        End Using
    End Sub

    <Fact>
    Public Sub CekTarifB2BChargesPerKoliWithTheOverweightMultiplier()
        Using db = Seed()
            ' Of the three rows, only CS1 on REG matches the request, so CS2's row and the EKO row
            ' must be skipped.
            db.Exec("INSERT INTO Administration_PriceListB2B (KodePickup, KodeDestinasi, KodeLayanan, KodeCustomer, HargaPerKoli, MaxKgPerKoli) VALUES
                ('PP01', 'DP01', 'REG', 'CS2', 99000, 50), ('PP01', 'DP01', 'REG', 'CS1', 15000, 10), ('PP01', 'DP01', 'EKO', 'CS1', 1000, 10)")
            Dim p As New CekTarifB2B With {.UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code, .Koli = 2, .Berat = 25, .Asuransi = "Yes", .NilaiBarang = 1150000,
                .KodePickup = "PP01", .KodeDestinasi = "DP01", .KodeLayanan = "REG", .KodeCustomer = "CS1"}
            Dim svc As New Service1()
            Dim r = svc.CekTarifB2B(p)
            ' 25 kg / 10 kg = 2.5: 2 koli x 2.5 x 15000 = 75000; + insurance 7300 = 82300 -> 82500
            Assert.Equal({"Success", "", "AG02", "Agen Dua"}, {r.Result, r.Message, r.KodeAgenTujuan, r.AgenTujuan})
            ' BiayaKirimDasar is the per-koli price 15000, and MaxBeratPerKoli 10 comes from the
            ' row.
            Assert.Equal({10D, 2D, 2.5D, 7300D, 15000D, 75000D, 82500D}, {r.MaxBeratPerKoli, r.Koli, r.PengaliKoli, r.BiayaAsuransi, r.BiayaKirimDasar, r.TotalBiayaTanpaAsuransi, r.TotalBiayaKirim})
            Assert.Equal({"J1", "J4"}, r.daftarPerjalananTersediaList.Select(Function(x) x.KodePerjalanan))
            ' the multiplier goes up in quarters: 10 -> 1, 21 -> 2.25, 27 -> 2.75, 29 -> 3
            Assert.Equal({1D, 2.25D, 2.75D, 3D}, {10D, 21D, 27D, 29D}.Select(Function(b)
                                                                                ' The multiplier is weight divided by the per-koli
                                                                                ' maximum, raised to the next quarter: 21 / 10 = 2.1
                                                                                ' gives 2.25, 2.7 gives 2.75, 2.9 gives 3, and
                                                                                ' exactly 10 kg gives 1. The lambda changes the
                                                                                ' shared request, so p keeps Berat 29 afterwards.
                                                                                p.Berat = b
                                                                                Return svc.CekTarifB2B(p).PengaliKoli
                                                                            End Function))
            p.KodeCustomer = "CS9"
            ' With customer CS9 there is no price row.
            Dim noPriceList = svc.CekTarifB2B(p)
            Assert.Equal({"Failed", "Maaf. Price List belum tersedia"}, {noPriceList.Result, noPriceList.Message})
        End Using
    End Sub

    <Fact>
    Public Sub CekTarifPengirimanMotorQuotesPerMotorcycle()
        Using db = Seed()
            ' MTR1 from PP01 to DP01 costs 500000 per motorcycle. The DP02 row exists for the case
            ' with no receiving agent.
            db.Exec("INSERT INTO Administration_PriceListPengirimanMotor (KodePickup, KodeDestinasi, KodeProduk, KodeLayanan, HargaPengiriman) VALUES
                ('PP01', 'DP01', 'MTR2', 'REG', 750000), ('PP01', 'DP01', 'MTR1', 'REG', 500000), ('PP01', 'DP02', 'MTR1', 'REG', 400000)")
            Dim p As New CekTarifPengirimanMotor With {.UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code, .Qty = 2, .Asuransi = "Yes", .NilaiBarang = 1150000,
                .KodePickup = "PP01", .KodeDestinasi = "DP01", .KodeProduk = "MTR1", .KodeLayanan = "REG"}
            Dim svc As New Service1()
            Dim r = svc.CekTarifPengirimanMotor(p)
            Assert.Equal({"Success", "MTR1", "Motor Kecil", "AG02", "Agen Dua"}, {r.Result, r.KodeProduk, r.Produk, r.KodeAgenTujuan, r.AgenTujuan})
            ' 2 x 500000 = 1000000, plus 7300 insurance. The 1007300 is returned as it is, with no
            ' rounding to 500.
            Assert.Equal({500000D, 7300D, 1000000D, 1007300D}, {r.BiayaKirimDasar, r.BiayaAsuransi, r.TotalBiayaTanpaAsuransi, r.TotalBiayaKirim})
            Assert.Equal({"J1", "J4"}, r.daftarPerjalananTersediaList.Select(Function(x) x.KodePerjalanan))
            p.KodeDestinasi = "DP02"
            ' DP02 has a price but no receiving agent, so the total stays 0.
            Dim noAgent = svc.CekTarifPengirimanMotor(p)
            Assert.Equal({"Tidak Ada Agen Tujuan", "Belum ada Agent yang meng-handle di Destinasi Point", "MTR1"}, {noAgent.Result, noAgent.Message, noAgent.KodeProduk})
            Assert.Equal(0D, noAgent.TotalBiayaKirim)
            p.KodePickup = "PP02"
            ' PP02 has no motorcycle price row.
            Assert.Equal("Maaf. Price List belum tersedia", svc.CekTarifPengirimanMotor(p).Message)
        End Using
    End Sub

    <Fact>
    Public Sub WrongAuthenticationOrCodeGetsNothing()
        Using db = Seed()
            Dim svc As New Service1()
            ' A wrong authentication returns a settings object with no agent code.
            Assert.Null(svc.PengirimanPaketSetting("u1", "wrong", TestDb.Code).KodeAgen)
            Dim p = Retail("PAKET", 5) : p.Code = "wrong"
            Dim r = svc.CekTarifRetail(p)
            ' A wrong code returns Failed with no message.
            Assert.Equal({"Failed", Nothing}, {r.Result, r.Message})
        End Using
    End Sub

End Class
