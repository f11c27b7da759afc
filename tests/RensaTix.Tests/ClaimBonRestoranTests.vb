''' <summary>Meal-receipt claims (claim bon) and the restaurant app.</summary>
Public Class ClaimBonRestoranTests

    ' A 1x1 PNG; InsertClaimBon re-saves it as JPEG.
    Private Const Png As String = "iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAYAAAAfFcSJAAAADUlEQVR42mNk+M9QDwADhgGAWjR9awAAAABJRU5ErkJggg=="

    Private Shared Sub Claims(db As TestDb)
        db.Exec("INSERT INTO Process_ClaimBon (Idx, CreatedBy, CreatedOn, UserId, Tanggal, Latitude, Longitude, Status, Photo, TanggalBayar, Nominal, Keterangan) VALUES " &
                "(5, 'u1', @p0, 'u1', @p1, '-6.1', '106.7', 'Paid', '5.jpg', @p2, 35000, 'makan siang'), " &
                "(6, 'u2', @p0, 'u2', @p1, '-6.3', '106.9', 'Upload', '6.jpg', NULL, 12000, 'kopi'), " &
                "(7, 'u1', @p0, 'u1', @p2, '-6.2', '106.8', 'Upload', NULL, NULL, NULL, 'parkir')",
                New Date(2024, 5, 1), New Date(2024, 5, 1, 12, 30, 0), New Date(2024, 5, 2, 9, 0, 0))
    End Sub

    <Fact>
    Public Sub ViewListClaimBonListsOnlyTheUsersClaims()
        Using db As New TestDb()
            Claims(db)
            ' Sorting by Idx fixes the order whatever the query returns, so list(0) is claim 5 and
            ' list(1) is claim 7.
            Dim list As List(Of ClaimBon) = New Service1().ViewListClaimBon("u1", TestDb.Auth, TestDb.Code).OrderBy(Function(c) c.Idx).ToList()
            Assert.Equal({"5", "7"}, list.Select(Function(c) c.Idx))
            Dim c5 As ClaimBon = list(0)
            ' The service is expected to return both dates as strings in the "yyyy-MMM-dd
            ' HH:mm:ss" pattern. Latitude and longitude come back as the stored strings.
            ' Longtitude is the property's own spelling.
            Assert.Equal({"u1", New Date(2024, 5, 1, 12, 30, 0).ToString("yyyy-MMM-dd HH:mm:ss"), "-6.1", "106.7", "Paid", "5.jpg", New Date(2024, 5, 2, 9, 0, 0).ToString("yyyy-MMM-dd HH:mm:ss"), "makan siang"},
                         {c5.UserId, c5.Tanggal, c5.Latitude, c5.Longtitude, c5.Status, c5.Photo, c5.TanggalBayar, c5.Keterangan})
            Assert.Equal(35000.0, c5.Nominal)
            ' Claim 7's NULL TanggalBayar comes back as Nothing and its NULL Nominal as 0.0. CObj
            ' boxes the Double so both values fit in one Object array.
            Assert.Equal({Nothing, 0.0}, {list(1).TanggalBayar, CObj(list(1).Nominal)})
        End Using
    End Sub

    <Fact>
    Public Sub ViewClaimBonShowsAClaimOnlyToItsOwner()
        Using db As New TestDb()
            Claims(db)
            Dim own As ClaimBon = New Service1().ViewClaimBon("u1", TestDb.Auth, TestDb.Code, "5")
            Assert.Equal({"5", "u1", "Paid", "5.jpg"}, {own.Idx, own.UserId, own.Status, own.Photo})
            Assert.Equal(35000.0, own.Nominal)
            ' Claim 6 belongs to u2, so asking for it as u1 gives back an object with Idx and
            ' UserId left unset, rather than Nothing or an exception.
            Dim other As ClaimBon = New Service1().ViewClaimBon("u1", TestDb.Auth, TestDb.Code, "6")
            Assert.Null(other.Idx)
            Assert.Null(other.UserId)
        End Using
    End Sub

    <Fact>
    Public Sub InsertClaimBonSavesThePhotoUnderTheClaimsOwnId()
        Using db As New TestDb()
            Claims(db)
            ' The photo folder setting gets a trailing separator. The assertion below finds the
            ' file directly inside db.Folder, so the service is expected to append the file name
            ' to this value.
            db.Config("FotoClaimBonUrl", db.Folder & IO.Path.DirectorySeparatorChar)
            Dim p As New InputClaimBon With {.Tanggal = "2024-05-03 19:45:00", .Latitude = "-6.4", .Longitude = "107.1", .Photo = Png, .Nominal = 27500,
                .Keterangan = "tol", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code}
            ' The seeded rows end at Idx 7, so this claim gets Idx 8, and its photo is expected to
            ' be named 8.jpg after that id.
            Dim res As InputClaimBon_Execution = New Service1().InsertClaimBon(p)
            Assert.Equal({"Success", "Input Klaim Bon Perjalanan Berhasil."}, {res.Result, res.Message})
            ' Concatenating every column with || lets one scalar check the whole row. Status
            ' starts as Upload, and the Nominal of 27500 reads back without decimals.
            Assert.Equal("u1|u1|2024-05-03 19:45:00|-6.4|107.1|Upload|8.jpg|27500|tol",
                         db.Scalar("SELECT CreatedBy || '|' || UserId || '|' || Tanggal || '|' || Latitude || '|' || Longitude || '|' || Status || '|' || Photo || '|' || Nominal || '|' || Keterangan FROM Process_ClaimBon WHERE Idx = 8"))
            Assert.True(IO.File.Exists(IO.Path.Combine(db.Folder, "8.jpg")))
            ' An empty Photo still inserts the claim (Idx 9), but its Photo column stays NULL and
            ' no file name is stored.
            p.Photo = ""
            Assert.Equal("Success", New Service1().InsertClaimBon(p).Result)
            Assert.Equal(DBNull.Value, db.Scalar("SELECT Photo FROM Process_ClaimBon WHERE Idx = 9"))
            ' A photo that is no image keeps no claim.
            p.Photo = "AAAA"
            res = New Service1().InsertClaimBon(p)
            Assert.Equal({"Failed", "Input Klaim Bon Perjalanan Gagal."}, {res.Result, res.Message})
            ' COUNT(*) comes back from SQLite as a Long, hence 0L. No row past 9 shows the failed
            ' insert left nothing behind.
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM Process_ClaimBon WHERE Idx > 9"))
        End Using
    End Sub

    <Fact>
    Public Sub InsertClaimBonWithAWrongCodeWritesNothing()
        Using db As New TestDb()
            ' The table starts empty here. A wrong Code gives Failed with no Message, unlike the
            ' image failure above, which carries a message.
            Dim res As InputClaimBon_Execution = New Service1().InsertClaimBon(New InputClaimBon With {.Tanggal = "2024-05-03 19:45:00", .Nominal = 1, .UserId = "u1", .Authentication = TestDb.Auth, .Code = "wrong"})
            Assert.Equal({"Failed", Nothing}, {res.Result, res.Message})
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM Process_ClaimBon"))
        End Using
    End Sub

    <Fact>
    Public Sub ListBusRestoranListsTodaysArrivalsAtTheRestaurant()
        ' All five trips below name RST1 except T5. Only RST1 trips with a restaurant arrival
        ' today come back, which matches the restaurant code given to TestDb.
        Using db As New TestDb("RST1")
            ' Every trip departs today at 06:00. dep.AddDays(1) is the arrival used for all of
            ' them.
            Dim dep As Date = Date.Today.AddHours(6)
            db.Exec("INSERT INTO Administration_City (KodeKota, NamaKota, Region) VALUES ('JKT', 'Jakarta', 'JAKARTA'), ('SBY', 'Surabaya', 'JAWA TIMUR'), ('MER', 'Merak', 'BANTEN'), ('PNRG', 'Ponorogo', 'JAWA TIMUR'), ('SMG', 'Semarang', 'JAWA TENGAH')")
            db.Exec("INSERT INTO Administration_RuteLayanan (KodeRute, Origin, Destination) VALUES ('R-JKT', 'JKT', 'SBY'), ('R-MER', 'MER', 'PNRG'), ('R-SMG', 'SMG', 'JKT')")
            db.Exec("INSERT INTO Administration_Employee (KodeKaryawan, Nama, CB, CO) VALUES ('DRV1', 'Budi', 'adm', @p0), ('KNK1', 'Joko', 'adm', @p0)", dep)
            ' Route schedule JR-JKT reaches DP0001 at 14:30. JR-MER reaches DP0000 at 23:00 marked
            ' NextDay Yes, then DP0001 at 02:15.
            db.Exec("INSERT INTO Process_RuteDestination (KodeRuteDestinasi, KodeJadwalRute, KodeDestinasi, WaktuSampai, NextDay) VALUES " &
                    "('RD1', 'JR-JKT', 'DP0001', '14:30', 'No'), ('RD2', 'JR-MER', 'DP0000', '23:00', 'Yes'), ('RD3', 'JR-MER', 'DP0001', '02:15', 'No')")
            ' T3 has no KodeJadwalRute, so its restaurant time is the WaktuTibaRestoran column,
            ' today 16:00. T4 arrives tomorrow (@p3) and T5 is at RST2, so neither is listed.
            db.Exec("INSERT INTO Process_Jadwal (KodePerjalanan, KodeRute, KodeDriver, KodeKenek, WaktuKeberangkatan, WaktuSampai, KodeJadwalRute, KodeRestoran, WaktuTibaRestoran) VALUES " &
                    "('T1', 'R-JKT', 'DRV1', 'KNK1', @p0, @p1, 'JR-JKT', 'RST1', @p2), ('T2', 'R-MER', 'DRV1', 'KNK9', @p0, @p1, 'JR-MER', 'RST1', @p2), " &
                    "('T3', 'R-SMG', 'DRV9', 'KNK1', @p0, @p1, NULL, 'RST1', @p2), ('T4', 'R-SMG', 'DRV1', 'KNK1', @p0, @p1, NULL, 'RST1', @p3), ('T5', 'R-SMG', 'DRV1', 'KNK1', @p0, @p1, NULL, 'RST2', @p2)",
                    dep, dep.AddDays(1), Date.Today.AddHours(16), Date.Today.AddDays(1).AddHours(10))
            Dim list As List(Of BusDetailRestoran) = New Service1().ListBusRestoran("u1", TestDb.Auth, TestDb.Code).OrderBy(Function(b) b.KodePerjalanan).ToList()
            Assert.Equal({"T1", "T2", "T3"}, list.Select(Function(b) b.KodePerjalanan))
            ' Rute joins the city names of origin and destination. NoPlat is "-" because the trips
            ' have no bus.
            Assert.Equal({"Jakarta - Surabaya", "Budi", "Joko", dep.ToString("dd MMMM yyyy HH:mm"), dep.AddDays(1).ToString("dd MMMM yyyy HH:mm"), "-"},
                         {list(0).Rute, list(0).NamaDriver, list(0).NamaKenek, list(0).WaktuKeberangkatan, list(0).WaktuSampai, list(0).NoPlat})
            ' T1 gets today at 14:30 from its DP0001 row. T2 gets 02:15 on the next day, after its
            ' DP0000 stop marked NextDay Yes. T3 falls back to the stored 16:00.
            Assert.Equal({Date.Today.ToString("dd MMMM yyyy") & " 14:30", Date.Today.AddDays(1).ToString("dd MMMM yyyy") & " 02:15", Date.Today.AddHours(16).ToString("dd MMMM yyyy HH:mm")},
                         list.Select(Function(b) b.WaktuTibaRestoran))
            ' KNK9 and DRV9 have no employee row, so the missing name is shown as "-".
            Assert.Equal({"-", "-"}, {list(1).NamaKenek, list(2).NamaDriver})
        End Using
    End Sub

    <Fact>
    Public Sub ManifestPerjalananRestoranCountsPassengersPerAgentAndRoute()
        Using db As New TestDb("RST1")
            db.Exec("INSERT INTO Administration_Agent (KodeAgen, NamaAgen) VALUES ('AG01', 'Agen Pulo Gebang'), ('AG02', 'Agen Bekasi')")
            db.Exec("INSERT INTO Administration_PickupPoint (KodePickup, PickupPoint) VALUES ('PP1', 'Pulo Gebang'), ('PP2', 'Bekasi')")
            db.Exec("INSERT INTO Administration_DestinationPoint (KodeDestinasi, DestinationPoint) VALUES ('DP1', 'Semarang'), ('DP2', 'Solo')")
            ' J1 has three AG01 tickets and one AG02 ticket. K5 is on J2 and must not be counted.
            db.Exec("INSERT INTO Process_Tiket (KodeTiket, KodePerjalanan, NomorBangku, KodeAgen, KodePickup, KodeDestinasi) VALUES " &
                    "('K1', 'J1', '1A', 'AG01', 'PP1', 'DP1'), ('K2', 'J1', '1B', 'AG01', 'PP1', 'DP1'), ('K3', 'J1', '2A', 'AG02', 'PP2', 'DP1'), " &
                    "('K4', 'J1', '2B', 'AG01', 'PP1', 'DP2'), ('K5', 'J2', '1A', 'AG01', 'PP1', 'DP1')")
            Dim m As ManifestPerjalananDriver = New Service1().ManifestPerjalananRestoran("u1", TestDb.Auth, TestDb.Code, "J1")
            ' Rows group by pickup-destination route and agent, counting tickets. The sequence is
            ' compared in order: Bekasi - Semarang, then Pulo Gebang - Semarang, then Pulo Gebang
            ' - Solo.
            Assert.Equal({"Bekasi - Semarang|Agen Bekasi|1", "Pulo Gebang - Semarang|Agen Pulo Gebang|2", "Pulo Gebang - Solo|Agen Pulo Gebang|1"},
                         m.ManifestDetail.Select(Function(d) d.Route & "|" & d.NamaAgen & "|" & d.Jumlah))
        End Using
    End Sub

    <Fact>
    Public Sub MenuMakananByPerjalananGivesActiveMenusOfTheTripsRestaurantAndBusType()
        Using db As New TestDb()
            ' J1 runs bus B1, whose type is EXE, at RST1. J2 runs a different bus at a different
            ' restaurant.
            db.Exec("INSERT INTO Process_Jadwal (KodePerjalanan, KodeRute, KodeBus, KodeRestoran) VALUES ('J1', 'R1', 'B1', 'RST1'), ('J2', 'R1', 'B2', 'RST2')")
            db.Exec("INSERT INTO Administration_Bus (KodeBus, KodeTipeBus, CB, CO) VALUES ('B1', 'EXE', 'adm', '2024-01-01'), ('B2', 'EDD', 'adm', '2024-01-01')")
            ' Only menus 1 and 5 are RST1, EXE and Status Yes. Menu 2 is inactive, 3 has the other
            ' bus type and 4 belongs to RST2.
            db.Exec("INSERT INTO Administration_MenuMakanan (KodeMenuId, KodeRestoran, KodeTipeBus, JudulMenu, DetailMenu, Status, CB, CO) VALUES " &
                    "(1, 'RST1', 'EXE', 'Nasi Ayam', 'ayam, teh', 'Yes', 'adm', '2024-01-01'), (2, 'RST1', 'EXE', 'Rawon', 'rawon', 'No', 'adm', '2024-01-01'), " &
                    "(3, 'RST1', 'EDD', 'Gado', 'gado', 'Yes', 'adm', '2024-01-01'), (4, 'RST2', 'EXE', 'Pecel', 'pecel', 'Yes', 'adm', '2024-01-01'), " &
                    "(5, 'RST1', 'EXE', 'Soto', 'soto, jeruk', 'Yes', 'adm', '2024-01-01')")
            Dim list As List(Of MenuMakananByPerjalanan) = New Service1().MenuMakananByPerjalanan("J1", "u1", TestDb.Auth, TestDb.Code)
            ' The trip code comes before the user here, unlike the other calls. Ordering the
            ' strings makes the check independent of row order.
            Assert.Equal({"1|Nasi Ayam|ayam, teh", "5|Soto|soto, jeruk"}, list.Select(Function(x) x.kodeMenuId & "|" & x.judulMenu & "|" & x.detailMenu).OrderBy(Function(s) s))
        End Using
    End Sub

End Class
