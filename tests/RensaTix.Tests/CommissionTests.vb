''' <summary>Commissions of ticket agents, kenek and parcel agents.</summary>
Public Class CommissionTests

    ''' <summary>
    ''' Trip J1 (EXE route, 2024-03-05) and J2 (BAC route, 2024-03-20), J3 (2024-04-02). Agent AG01 (pickup PK1) has a fee row
    ''' for EXE only; AG02 (pickup PK2) has none. AG0166 is a pooled agent selling at PK1 and PK2.
    ''' </summary>
    Private Shared Function NewDb() As TestDb
        Dim db As New TestDb()
        ' J1 and J3 use EXE-20 and J2 uses BAC-40. NamaTipeBus supplies the names Executive and
        ' Big Bus that KomisiAgen reports.
        db.Exec("INSERT INTO Administration_BusType (KodeTipeBus, NamaTipeBus) VALUES ('EXE-20', 'Executive'), ('BAC-40', 'Big Bus')")
        ' Both routes carry UangMakan 10000 and UangBekal 50000. The J2 figures in the comments
        ' below take these as the meal and fee deductions per ticket.
        db.Exec("INSERT INTO Administration_RuteLayanan (KodeRute, KodeTipeBus, Origin, Destination, UangMakan, UangBekal, CB, CO) VALUES ('R1', 'EXE-20', 'Jakarta', 'Padang', 10000, 50000, 'x', '2024-01-01'), ('R2', 'BAC-40', 'Jakarta', 'Jambi', 10000, 50000, 'x', '2024-01-01')")
        db.Exec("INSERT INTO Process_Jadwal (KodePerjalanan, KodeRute, KodeBus, WaktuKeberangkatan, CB, CO) VALUES ('J1', 'R1', 'B1', '2024-03-05 08:00:00', 'x', '2024-01-01'), ('J2', 'R2', 'B2', '2024-03-20 09:00:00', 'x', '2024-01-01'), ('J3', 'R1', 'B1', '2024-04-02 08:00:00', 'x', '2024-01-01')")
        db.Exec("INSERT INTO Administration_Agent (KodeAgen, NamaAgen, KodePickup, Komisi, HandlingPassenger, FoodFee, AgentFee, CB, CO) VALUES " &
                "('AG01', 'Agen Satu', 'PK1', 10, 2000, 'Yes', 5000, 'x', '2024-01-01'), ('AG02', 'Agen Dua', 'PK2', 8, 1000, 'No', 0, 'x', '2024-01-01'), ('AG0166', 'Agen Pool', 'PK9', 5, 0, 'No', 0, 'x', '2024-01-01')")
        ' The EXE row (15%, Sales 3000, no meal cut) is what J1's figures use, although J1's type
        ' code is EXE-20. No trip uses the VIP row.
        db.Exec("INSERT INTO Administration_AgentFee (KodeAgen, TipeBusHelper, Komisi, PotonganMakanan, Sales) VALUES ('AG01', 'EXE', 15, 'No', 3000), ('AG01', 'VIP', 20, 'No', 0)")
        Dim n As Integer = 0
        ' Each entry reads trip, seat, passenger, price, agent and pickup. BG1 BAGASI is luggage
        ' and XXXXXXXX1 an extra seat; the expected sold counts leave out both.
        For Each t In {"J1 1A Ani 150000 AG01 PK1", "J1 1B Bob 150000 AG01 PK1", "J1 BG1 BAGASI 20000 AG01 PK1", "J1 XXXXXXXX1 Ext 150000 AG01 PK1",
                       "J1 2A Cia 100000 AG0166 PK1", "J1 2B Dan 100000 AG0166 PK1", "J1 2C Eka 100000 AG0166 PK2", "J1 3A Fay 100000 AG02 PK2",
                       "J2 1A Gus 120000 AG01 PK1", "J2 1B Hana 120000 AG01 PK1", "J3 1A Ira 150000 AG01 PK1"}
            Dim f = t.Split(" "c)
            ' n numbers the tickets T1 to T11 in list order, so every KodeTiket is unique.
            n += 1
            db.Exec("INSERT INTO Process_Tiket (KodeTiket, KodePerjalanan, NomorBangku, NamaPenumpang, Harga, KodeAgen, KodePickup, CB, CO) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, 'x', '2024-01-01')",
                    "T" & n, f(0), f(1), f(2), CDec(f(3)), f(4), f(5))
        Next
        Return db
    End Function

    <Fact>
    Public Sub KomisiAgenCountsTheAgentsTicketsPerTripInTheRange()
        Using db = NewDb()
            ' The end date comes first, then the start. March 1 to 31 covers J1 and J2 but not J3
            ' on 2 April.
            Dim r = New Service1().KomisiAgen("2024-03-31", "2024-03-01", "u1", TestDb.Auth, TestDb.Code)
            ' J1 counts 2 for AG01 out of its four rows, because the luggage and XXXXXXXX1 rows
            ' are not counted.
            Assert.Equal({"J1 2 Executive Jakarta - Padang", "J2 2 Big Bus Jakarta - Jambi"}, r.Select(Function(x) $"{x.KodePerjalanan} {x.TotalTiket} {x.NamaTipeBus} {x.AsalTujuan}").ToArray())
            Assert.Equal("Agen Satu", r(0).NamaAgen)
            Assert.Equal("2024-03-05 08:00", r(0).WaktuKeberangkatan)
            Assert.Equal("B2", r(1).KodeBus)
            ' Compact yyyyMMdd dates are accepted too. Starting on 10 March leaves only J2,
            ' departing on the 20th.
            Assert.Single(New Service1().KomisiAgen("20240331", "20240310", "u1", TestDb.Auth, TestDb.Code))
        End Using
    End Sub

    <Fact>
    Public Sub GetKomisiAgenGivesThePooledTicketsCommissionAtTheAgentsPickupPoint()
        Using db = NewDb()
            ' komisi is passed ByRef and comes back holding AG01's own Komisi of 10, not the fee
            ' row's 15 used in the figure.
            Dim komisi As Double = 0
            ' EXE fee row: 15% of (2 x 100000 - 2 x Sales 3000), plus handling 2 x 2000; no meal cut (PotonganMakanan No).
            Assert.Equal(33100.0, New Service1().GetKomisiAgen("J1", "AG01", komisi), 6)
            Assert.Equal(10.0, komisi)
            ' J2 has no pooled tickets: the agent's own BAC tickets, 10% of (240000 - 2 x 10000 - 2 x 5000) - 2 x 2000.
            Assert.Equal(17000.0, New Service1().GetKomisiAgen("J2", "AG01", komisi), 6)
        End Using
    End Sub

    <Fact>
    Public Sub GetKomisiAndNetIncomeAgenUsesTheFeeOfTheBusTypeOrTheAgent()
        Using db = NewDb()
            Dim details As String = "", sold As Integer = 0
            ' J1 (EXE row): 15% of (300000 - 2 x 3000) - 2 x 2000 = 40100; net 300000 - 40100 + luggage 20000.
            Assert.Equal("40100-279900", New Service1().GetKomisiAndNetIncomeAgen("J1", "AG01", 150000, details, sold))
            Assert.Equal(2, sold)
            Assert.Equal("", details)
            ' J2 (BAC, no fee row): agent's 10% of (240000 - 2 x meal 10000 - 2 x fee 5000) - 2 x 2000 = 17000.
            Assert.Equal("17000-223000", New Service1().GetKomisiAndNetIncomeAgen("J2", "AG01", 120000, details, sold))
            ' There is no luggage on J2, so the net is simply 240000 - 17000 = 223000.
            Assert.Equal(2, sold)
        End Using
    End Sub

    <Fact>
    Public Sub GetKomisiAndNetIncomeAgenSplitsPooledTicketsByPickupPoint()
        Using db = NewDb()
            Dim details As String = "", sold As Integer = 0
            ' PK1 -> AG01: 15% of (200000 - 6000) + 4000 = 33100; PK2 -> AG02 (its own ticket too): 8% of 200000 + 2000 = 18000.
            Dim r = New Service1().GetKomisiAndNetIncomeAgen("J1", "AG0166", 100000, details, sold)
            ' The net 368900 is 186900 + 182000, the two agents' nets in details. The leading
            ' 18000 equals the AG02 entry's commission.
            Assert.Equal("18000-368900", r)
            ' Each entry reads agent-commission-net-count. AG01's net 186900 is 200000 - 33100 +
            ' 20000 luggage. AG02 counts pooled 2C plus its own 3A, with net 200000 - 18000.
            Assert.Equal("AG01-33100-186900-2,AG02-18000-182000-2", details)
            Assert.Equal(4, sold)
        End Using
    End Sub

    Private Shared Sub Paket(db As TestDb, no As String, tipe As String, tgl As String, agen As String, penerima As String, biaya As Decimal, kirim As Decimal, terima As Decimal, Optional konf As String = Nothing, Optional kenek As String = Nothing, Optional kk As String = Nothing, Optional komisiKenek As Decimal = 0)
        db.Exec("INSERT INTO Process_PengirimanPaket (NoPengiriman, TglPengiriman, TipeCustomer, KodeAgen, KodeAgenPenerima, TotalBiayaKirim, NilaiKomisiPengiriman, NilaiKomisiPenerimaan, NoKonfirmasiSuratJalan, KodeKenek, NoKonfirmasiKenek, NilaiKomisiKenek, KodeStatus, CB, CO) " &
                "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, '04', 'x', @p1)",
                no, tgl, tipe, agen, penerima, biaya, kirim, terima, If(konf, CObj(DBNull.Value)), If(kenek, CObj(DBNull.Value)), If(kk, CObj(DBNull.Value)), komisiKenek)
    End Sub

    <Fact>
    Public Sub KomisiPaketKenekSumsLastAndThisMonth()
        Using db = NewDb()
            ' lastMonth is the first day of the previous month and older the month before that.
            ' Confirmation KK1 falls in this month, KK2 in last month and KK3 in older; KK4
            ' belongs to kenek K2.
            Dim thisMonth = Date.Today, lastMonth = New Date(Date.Today.Year, Date.Today.Month, 1).AddMonths(-1), older = lastMonth.AddMonths(-1)
            db.Exec("INSERT INTO Process_KonfirmasiSuratJalan_Kenek (NoKonfirmasiKenek, TglKonfirmasiKenek, NoSuratJalan, KodeKenek, CB, CO) VALUES ('KK1', @p0, 'SJ1', 'K1', 'x', @p0), ('KK2', @p1, 'SJ2', 'K1', 'x', @p1), ('KK3', @p2, 'SJ3', 'K1', 'x', @p2), ('KK4', @p0, 'SJ4', 'K2', 'x', @p0)", thisMonth, lastMonth, older)
            Paket(db, "P1", "Retail", "2024-01-01", "AG01", "AG02", 50000, 0, 0, kenek:="K1", kk:="KK1", komisiKenek:=5000)
            Paket(db, "P2", "B2B", "2024-01-01", "AG01", "AG02", 30000, 0, 0, kenek:="K1", kk:="KK1", komisiKenek:=3000)
            Paket(db, "P3", "Retail", "2024-01-01", "AG01", "AG02", 40000, 0, 0, kenek:="K1", kk:="KK2", komisiKenek:=4000)
            Paket(db, "P4", "Retail", "2024-01-01", "AG01", "AG02", 99990, 0, 0, kenek:="K1", kk:="KK3", komisiKenek:=9999)
            Paket(db, "P5", "Retail", "2024-01-01", "AG01", "AG02", 70000, 0, 0, kenek:="K2", kk:="KK4", komisiKenek:=7000)
            ' This month is 8000, from P1 5000 plus P2 3000 via KK1, counting Retail and B2B
            ' alike. Last month is 4000 from P3. All send dates are 2024-01-01, so the month comes
            ' from the confirmation date.
            Dim r = New Service1().KomisiPaketKenek("K1", "u1", TestDb.Auth, TestDb.Code)
            ' The month names are expected in Indonesian, formatted with the id-ID culture.
            Dim id As New Globalization.CultureInfo("id-ID")
            Assert.Equal("K1", r.KodeKenek)
            Assert.Equal(8000D, r.NominalBulanIni)
            Assert.Equal(4000D, r.NominalBulanLalu)
            Assert.Equal(thisMonth.ToString("MMMM yyyy", id), r.BulanIni)
            Assert.Equal(lastMonth.ToString("MMMM yyyy", id), r.BulanLalu)
        End Using
    End Sub

    ''' <summary>Confirmations at AG01 in March (KF1) and April (KF2), at AG02 in March (KF3).</summary>
    Private Shared Function ParcelDb() As TestDb
        Dim db = NewDb()
        db.Exec("INSERT INTO Process_KonfirmasiSuratJalan (NoKonfirmasiSuratJalan, TglKonfirmasi, NoSuratJalan, KodeAgenPenerima, CB, CO) VALUES ('KF1', '2024-03-10 10:00:00', 'SJ1', 'AG01', 'x', '2024-03-10'), ('KF2', '2024-04-01 10:00:00', 'SJ2', 'AG01', 'x', '2024-04-01'), ('KF3', '2024-03-12 10:00:00', 'SJ3', 'AG02', 'x', '2024-03-12')")
        ' S1 to S4 are sent by AG01 and never confirmed. S3 falls on 1 April and S4 is B2B.
        Paket(db, "S1", "Retail", "2024-03-02 09:00:00", "AG01", "AG02", 100000, 10000, 0)
        Paket(db, "S2", "Retail", "2024-03-31 18:00:00", "AG01", "AG02", 50000, 5000, 0)
        Paket(db, "S3", "Retail", "2024-04-01 09:00:00", "AG01", "AG02", 80000, 8000, 0)
        Paket(db, "S4", "B2B", "2024-03-03 09:00:00", "AG01", "AG02", 60000, 6000, 0)
        ' R1 to R3 go from AG02 to AG01. R2 is dated in March but confirmed by KF2 in April. R4
        ' goes from AG01 to AG02, confirmed by KF3.
        Paket(db, "R1", "Retail", "2024-03-08 09:00:00", "AG02", "AG01", 40000, 4000, 4000, konf:="KF1")
        Paket(db, "R2", "Retail", "2024-03-30 09:00:00", "AG02", "AG01", 30000, 3000, 3000, konf:="KF2")
        Paket(db, "R3", "B2B", "2024-03-08 09:00:00", "AG02", "AG01", 20000, 2000, 2000, konf:="KF1")
        Paket(db, "R4", "Retail", "2024-03-09 09:00:00", "AG01", "AG02", 90000, 9000, 9000, konf:="KF3")
        Return db
    End Function

    <Fact>
    Public Sub KomisiPaketAgenSettlesRetailAndB2BForThePeriod()
        Using db = ParcelDb()
            ' S2 at 18:00 on the end date still counts, so the end day is included whole. R2 is
            ' left out because its confirmation falls in April, so receipts follow the
            ' confirmation date.
            Dim r = New Service1().KomisiPaketAgen("AG01", "2024-03-01", "2024-03-31", "u1", TestDb.Auth, TestDb.Code)
            ' Retail sent: S1, S2, R4 (R4 sent by AG01 too): 240000 - 24000 to deposit; received: R1, commission 4000.
            Assert.Equal({3D, 216000D, 1D, 4000D, 212000D}, {r.JumlahRetailKirim, r.NominalSetorRetail, r.JumlahRetailTerima, r.NominalTerimaRetail, r.TotalAkhirRetail})
            Assert.Equal("Setor", r.StatusAkhirRetail)
            ' For B2B the sent figure is S4's sending commission of 6000, not its price. The total
            ' adds both commissions, 6000 + 2000, so the agent receives.
            Assert.Equal({1D, 6000D, 1D, 2000D, 8000D}, {r.JumlahB2BKirim, r.NominalTerimaB2BKirim, r.JumlahB2BTerima, r.NominalTerimaB2BTerima, r.TotalAkhirB2B})
            Assert.Equal("Terima", r.StatusAkhirB2B)
            ' Retail owes 212000 and B2B brings in 8000, so the agent deposits 212000 - 8000 =
            ' 204000.
            Assert.Equal(204000D, r.TotalAkhirKeseluruhan)
            Assert.Equal("Setor", r.StatusAkhirKeseluruhan)
        End Using
    End Sub

    <Fact>
    Public Sub KomisiPaketAgenStatusesTerimaAndNothing()
        Using db = ParcelDb()
            Dim svc As New Service1()
            ' AG02 on 12 March: nothing sent, R4 received (commission 9000).
            Dim r = svc.KomisiPaketAgen("AG02", "2024-03-12", "2024-03-12", "u1", TestDb.Auth, TestDb.Code)
            Assert.Equal({"Terima", "Tidak Terima Apa-Apa", "Terima"}, {r.StatusAkhirRetail, r.StatusAkhirB2B, r.StatusAkhirKeseluruhan})
            Assert.Equal(9000D, r.TotalAkhirKeseluruhan)
            ' May has no parcels or confirmations, so every status reports that nothing moved.
            Dim none = svc.KomisiPaketAgen("AG01", "2024-05-01", "2024-05-31", "u1", TestDb.Auth, TestDb.Code)
            Assert.Equal({"Tidak Setor & Tidak Terima", "Tidak Terima Apa-Apa", "Tidak Setor & Tidak Terima"}, {none.StatusAkhirRetail, none.StatusAkhirB2B, none.StatusAkhirKeseluruhan})
        End Using
    End Sub

    <Fact>
    Public Sub WrongAuthenticationOrCodeGetsTheEmptyResult()
        Using db = NewDb()
            ' A wrong authentication, a wrong code and an unknown user each give an empty list.
            ' The single-record methods below return an object with a Nothing key instead.
            Assert.Empty(New Service1().KomisiAgen("2024-03-31", "2024-03-01", "u1", "wrong", TestDb.Code))
            Assert.Empty(New Service1().KomisiAgen("2024-03-31", "2024-03-01", "u1", TestDb.Auth, "wrong"))
            Assert.Empty(New Service1().KomisiAgen("2024-03-31", "2024-03-01", "nobody", TestDb.Auth, TestDb.Code))
            Assert.Null(New Service1().KomisiPaketKenek("K1", "u1", TestDb.Auth, "wrong").KodeKenek)
            Assert.Null(New Service1().KomisiPaketAgen("AG01", "2024-03-01", "2024-03-31", "u1", "wrong", TestDb.Code).KodeAgen)
        End Using
    End Sub

End Class
