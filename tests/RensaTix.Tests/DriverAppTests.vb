''' <summary>
''' Tests the driver-side endpoints of Service1, each against a fresh TestDb: driver reports,
''' attendance, live position, bus service reminders, passenger logs, the driver list and the trip
''' manifest. Each test seeds rows with db.Exec or the Trip and BusAndService helpers, then calls
''' one Service1 method with TestDb.Auth and TestDb.Code. It then checks the returned object and the
''' stored rows through db.Scalar. Several columns are often joined with "||" into one string, so a
''' single assertion covers a whole row. The numbering tests seed codes for both the current and the
''' previous month, which shows that the next number comes from the current month's highest code
''' alone.
''' </summary>
Public Class DriverAppTests

    Private Const Jpeg As String = "/9j/4AAQSkZJRgABAQAAAQABAAD/2wBDAAgGBgcGBQgHBwcJCQgKDBQNDAsLDBkSEw8UHRofHh0aHBwgJC4nICIsIxwcKDcpLDAxNDQ0Hyc5PTgyPC4zNDL/2wBDAQkJCQwLDBgNDRgyIRwhMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjL/wAARCAACAAIDASIAAhEBAxEB/8QAHwAAAQUBAQEBAQEAAAAAAAAAAAECAwQFBgcICQoL/8QAtRAAAgEDAwIEAwUFBAQAAAF9AQIDAAQRBRIhMUEGE1FhByJxFDKBkaEII0KxwRVS0fAkM2JyggkKFhcYGRolJicoKSo0NTY3ODk6Q0RFRkdISUpTVFVWV1hZWmNkZWZnaGlqc3R1dnd4eXqDhIWGh4iJipKTlJWWl5iZmqKjpKWmp6ipqrKztLW2t7i5usLDxMXGx8jJytLT1NXW19jZ2uHi4+Tl5ufo6erx8vP09fb3+Pn6/8QAHwEAAwEBAQEBAQEBAQAAAAAAAAECAwQFBgcICQoL/8QAtREAAgECBAQDBAcFBAQAAQJ3AAECAxEEBSExBhJBUQdhcRMiMoEIFEKRobHBCSMzUvAVYnLRChYkNOEl8RcYGRomJygpKjU2Nzg5OkNERUZHSElKU1RVVldYWVpjZGVmZ2hpanN0dXZ3eHl6goOEhYaHiImKkpOUlZaXmJmaoqOkpaanqKmqsrO0tba3uLm6wsPExcbHyMnK0tPU1dbX2Nna4uPk5ebn6Onq8vP09fb3+Pn6/9oADAMBAAIRAxEAPwD5/ooooA//2Q=="
    ''' <summary>
    ''' The yyMM prefix of report, attendance and log codes, computed from the clock when the
    ''' instance is built; xUnit builds a new instance for each test.
    ''' </summary>
    Private ReadOnly yyMM As String = Date.Now.ToString("yyMM")
    ''' <summary>
    ''' The previous month's codes are seeded with higher sequence numbers (0042, 0050, 0077) than
    ''' the current month's. If the service took the highest code across all months, the expected
    ''' next code would not match.
    ''' </summary>
    Private ReadOnly PrevMonth As String = Date.Now.AddMonths(-1).ToString("yyMM")

    ''' <summary>
    ''' Adds a Process_Jadwal row on route R1 that arrives eight hours after departure. Most callers
    ''' leave driver2 as Nothing; BusAndService sets it to make AG01 the second driver.
    ''' </summary>
    Private Shared Sub Trip(db As TestDb, kode As String, bus As String, driver As String, depart As Date, Optional driver2 As String = Nothing)
        db.Exec("INSERT INTO Process_Jadwal (KodePerjalanan, KodeRute, KodeBus, KodeDriver, KodeDriver2, WaktuKeberangkatan, WaktuSampai) VALUES (@p0, 'R1', @p1, @p2, @p3, @p4, @p5)", kode, bus, driver, driver2, depart, depart.AddHours(8))
    End Sub

    <Fact>
    Public Sub DriverReportNumbersWithinTheMonthTiesTodaysTripAndSavesPhotos()
        Using db As New TestDb()
            ' The configured URL is the test folder plus a trailing slash, so the service writes
            ' the image files where the File.Exists checks below look.
            db.Config("DriverReportImageUrl", db.Folder & "/")
            ' T-TOMORROW has the same driver but departs tomorrow, and T-OTHER departs today under
            ' another driver. The report must be tied only to T-TODAY.
            Trip(db, "T-TOMORROW", "B1", "AG01", Date.Today.AddDays(1).AddHours(9))
            Trip(db, "T-TODAY", "B1", "AG01", Date.Today.AddHours(9))
            Trip(db, "T-OTHER", "B2", "DR09", Date.Today.AddHours(7))
            ' Seeds 0006 and 0007 for this month and 0042 for last month, so the expected next
            ' code is 0008. SQLite's VALUES list exposes its single column as column1.
            db.Exec("INSERT INTO Process_DriverReport (KodeLaporan, TanggalLaporan, KodeKaryawan, UraianLaporan, CB, CO) SELECT column1, '2024-01-01', 'AG01', '-', 'u1', '2024-01-01' FROM (VALUES (@p0), (@p1), (@p2))", "KL" & yyMM & "0006", "KL" & yyMM & "0007", "KL" & PrevMonth & "0042")
            ' The report date is in 2024, yet the expected code uses the current yyMM. The number
            ' therefore follows the clock, not TanggalLaporan. The same base64 text is given to
            ' both image fields.
            Dim r = New Service1().DriverReport(New DriverReport With {.TanggalLaporan = "2024-05-06 07:08:09", .KodeKaryawan = "AG01", .UraianLaporan = "Ban bocor",
                .Teratasi = "No", .TipeMasalah = "Ban", .Lintang = "-6.2", .Bujur = "106.8", .Image1 = Jpeg, .Image2 = Jpeg, .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code})
            Dim k = "KL" & yyMM & "0008"
            Assert.Equal(CommonCode._Success, r.Result)
            Assert.Equal(k, r.KodeLaporan)
            ' The stored row must carry the matched trip, the Pending status, image names derived
            ' from the new code with suffixes _01 and _02, and the caller's UserId as CB.
            Assert.Equal("T-TODAY|Pending|" & k & "_01.jpg|" & k & "_02.jpg|u1|Ban bocor", db.Scalar("SELECT KodePerjalanan || '|' || StatusLaporan || '|' || Image1 || '|' || Image2 || '|' || CB || '|' || UraianLaporan FROM Process_DriverReport WHERE KodeLaporan = @p0", k))
            Assert.True(IO.File.Exists(IO.Path.Combine(db.Folder, k & "_01.jpg")))
            Assert.True(IO.File.Exists(IO.Path.Combine(db.Folder, k & "_02.jpg")))
        End Using
    End Sub

    <Fact>
    Public Sub DaftarDriverReportListsTheLastTwoMonthsWithTheResponse()
        Using db As New TestDb()
            ' KL1 is three months old and falls outside the window. KL2 (20 days old) and KL3 (one
            ' hour old) belong to AG01/u1, while KL4 belongs to another employee and creator.
            db.Exec("INSERT INTO Process_DriverReport (KodeLaporan, TanggalLaporan, KodeKaryawan, UraianLaporan, StatusLaporan, CB, CO) VALUES " &
                    "('KL1', @p0, 'AG01', 'old', 'Done', 'u1', @p0), ('KL2', @p1, 'AG01', 'a', 'Done', 'u1', @p1), ('KL3', @p2, 'AG01', 'b', 'Pending', 'u1', @p2), ('KL4', @p2, 'DR09', 'x', 'Pending', 'u9', @p2)",
                    Date.Now.AddMonths(-3), Date.Now.AddDays(-20), Date.Now.AddHours(-1))
            ' A response on KL2 with a fixed timestamp, so the date formats can be checked
            ' exactly.
            db.Exec("INSERT INTO Process_DriverReportResponse (KodeRespon, TanggalRespon, KodeLaporan, UraianRespon, CB, CO) VALUES ('R1', @p0, 'KL2', 'Sudah diganti', 'ops', @p0)", New Date(2024, 5, 6, 7, 8, 0))
            Dim l = New Service1().DaftarDriverReport("u1", TestDb.Auth, TestDb.Code)
            ' Newest first: KL3 before KL2. KL1 and KL4 are absent.
            Assert.Equal({"KL3", "KL2"}, l.Select(Function(x) x.KodeLaporan))
            ' KL3 has no response row, so its ReportResponse stays Nothing instead of an empty
            ' object.
            Assert.Null(l(0).ReportResponse)
            Assert.Equal("Yes", l(0).Teratasi)
            ' The same stored moment 2024-05-06 07:08 comes back in two formats: TanggalRespon as
            ' "06-May-2024 07:08" and CO as "2024-05-06 07:08".
            Assert.Equal("Sudah diganti|06-May-2024 07:08|2024-05-06 07:08", l(1).ReportResponse.UraianRespon & "|" & l(1).ReportResponse.TanggalRespon & "|" & l(1).ReportResponse.CO)
        End Using
    End Sub

    <Fact>
    Public Sub AbsensiDriverNumbersWithinTheMonthAndSavesTheSelfie()
        Using db As New TestDb()
            db.Config("AbsensiDriverImageUrl", db.Folder & "/")
            ' 0002 and 0003 exist this month, one of them for another user, and 0050 exists last
            ' month. The expected 0004 shows that numbering is shared across users and restarts
            ' each month.
            db.Exec("INSERT INTO Security_AbsensiDriver (KodeAbsen, UserId, AbsenDate) VALUES (@p0, 'u1', '2024-01-01'), (@p1, 'u2', '2024-01-01'), (@p2, 'u1', '2024-01-01')", "KA" & yyMM & "0002", "KA" & yyMM & "0003", "KA" & PrevMonth & "0050")
            Dim r = New Service1().AbsensiDriver(New AbsensiDriver With {.ImageBase64String = Jpeg, .Latitude = "0", .Longitude = "0", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code})
            ' The selfie file is named per user and day, "u1_" plus yyyyMMdd. The new KodeAbsen
            ' comes back in Message, not in a dedicated field.
            Dim k = "KA" & yyMM & "0004", f = "u1_" & Date.Now.ToString("yyyyMMdd") & ".jpg"
            Assert.Equal(CommonCode._Success, r.Result)
            Assert.Equal(k, r.Message)
            ' (Address IS NULL) yields 1 here because no address is stored for these coordinates
            ' in this test.
            Assert.Equal("u1|" & f & "|0|0|1", db.Scalar("SELECT UserId || '|' || ImageFileName || '|' || Latitude || '|' || Longitude || '|' || (Address IS NULL) FROM Security_AbsensiDriver WHERE KodeAbsen = @p0", k))
            Assert.True(IO.File.Exists(IO.Path.Combine(db.Folder, f)))
        End Using
    End Sub

    <Fact>
    Public Sub RealTimePositionInsertsThenUpdatesTheUsersRow()
        Using db As New TestDb()
            ' The existing u2 row must survive unchanged while u1's row is created and then
            ' updated.
            db.Exec("INSERT INTO Security_RealTimePosition (UserId, Latitude, Longitude) VALUES ('u2', '1', '2')")
            Dim svc As New Service1()
            ' The first call inserts u1's row. This endpoint is given only Code, with no
            ' Authentication.
            Assert.Equal(CommonCode._Success, svc.RealTimePosition(New RealTimePosition With {.UserId = "u1", .Latitude = "-6.1", .Longitude = "106.1", .Code = TestDb.Code}).Result)
            Assert.Equal(CommonCode._Success, svc.RealTimePosition(New RealTimePosition With {.UserId = "u1", .Latitude = "-6.5", .Longitude = "106.5", .Code = TestDb.Code}).Result)
            ' A wrong Code fails and must not overwrite the -6.5/106.5 values from the second
            ' call.
            Assert.Equal(CommonCode._Failed, svc.RealTimePosition(New RealTimePosition With {.UserId = "u1", .Latitude = "9", .Longitude = "9", .Code = "wrong"}).Result)
            ' A count of 1 proves the second call updated the row instead of adding one. With a
            ' single row, MAX simply returns its value.
            Assert.Equal("1|-6.5|106.5", db.Scalar("SELECT COUNT(*) || '|' || MAX(Latitude) || '|' || MAX(Longitude) FROM Security_RealTimePosition WHERE UserId = 'u1'"))
            Assert.Equal("1|2", db.Scalar("SELECT Latitude || '|' || Longitude FROM Security_RealTimePosition WHERE UserId = 'u2'"))
        End Using
    End Sub

    ''' <summary>
    ''' Bus B1 is at 25000 km with services at 2000 and lastService km. B2 is at 90000 km with one
    ''' service at 1000. Today's T2 on B1 has AG01 as second driver, and T1 on B2 has a different
    ''' driver.
    ''' </summary>
    Private Shared Sub BusAndService(db As TestDb, lastService As Integer)
        db.Exec("INSERT INTO Administration_Bus (KodeBus, NoPlatKendaraan, KilometerAkhir, CB, CO) VALUES ('B1', 'B 1234 XY', 25000, 'x', '2024-01-01'), ('B2', 'B 9 Z', 90000, 'x', '2024-01-01')")
        db.Exec("INSERT INTO Process_Service (KodeService, KodeBus, Kilometer) VALUES ('S1', 'B1', 2000), ('S2', 'B1', @p0), ('S3', 'B2', 1000)", lastService)
        Trip(db, "T1", "B2", "DR09", Date.Today.AddHours(6))
        Trip(db, "T2", "B1", "DR09", Date.Today.AddHours(8), "AG01")
    End Sub

    <Fact>
    Public Sub ReminderServiceBusReportsTheKilometresSinceTheLastService()
        Using db As New TestDb()
            BusAndService(db, 12000)
            Dim r = New Service1().ReminderServiceBus("u1", TestDb.Auth, TestDb.Code)
            Assert.Equal(CommonCode._Success, r.Result)
            ' 25000 − 12000 = 13000 km since the latest service. The 2000 km service would give
            ' 23000, so the highest service kilometre is the one used. The current kilometre is
            ' formatted with "#,###.##" under the running culture, matching how the service
            ' formats it. The message concerns B1, AG01's bus, not B2, even though B2 is far past
            ' its last service.
            Assert.Equal("Bus B 1234 XY (Kode : B1) belum melakukan servis berkala KM : 13000" & vbNewLine & "Kilometer sekarang sudah mencapai " & 25000.ToString("#,###.##"), r.Message)
        End Using
    End Sub

    <Fact>
    Public Sub ReminderServiceBusIsNothingWhenTheBusIsNotOverdue()
        Using db As New TestDb()
            ' With the latest service at 20000 km, only 5000 km have passed, and the method
            ' returns Nothing instead of a result object.
            BusAndService(db, 20000)
            Assert.Null(New Service1().ReminderServiceBus("u1", TestDb.Auth, TestDb.Code))
        End Using
    End Sub

    <Fact>
    Public Sub LogPenumpangNumbersWithinTheMonth()
        ' The TestDb employee code DR01 is what lands in KodeAgen; the request does not carry it.
        Using db As New TestDb("DR01")
            ' Two codes exist this month, yet the next is 0010 and not 0003. The number is the
            ' highest current-month sequence plus one, not a row count; last month's 0077 is
            ' ignored.
            db.Exec("INSERT INTO Process_LogPenumpang (KodeLog, TanggalLog, KodeAgen, KodeBus, CB, CO) SELECT column1, '2024-01-01', 'DR01', 'B1', 'u1', '2024-01-01' FROM (VALUES (@p0), (@p1), (@p2))", "LP" & yyMM & "0001", "LP" & yyMM & "0009", "LP" & PrevMonth & "0077")
            Dim r = New Service1().LogPenumpang(New LogPenumpang With {.TanggalLog = "2024-05-06 07:00:00", .KodeBus = "B1", .KodePerjalanan = "T1", .JumlahPenumpang = "3",
                .Asal = "Cikampek", .Tujuan = "Semarang", .Note = "naik di jalan", .Lintang = "-6.4", .Bujur = "107.4", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code})
            Dim k = "LP" & yyMM & "0010"
            Assert.Equal(CommonCode._Success, r.Result)
            Assert.Equal(k, r.KodeLog)
            Assert.Equal("DR01|B1|T1|3|Cikampek|Semarang|u1", db.Scalar("SELECT KodeAgen || '|' || KodeBus || '|' || KodePerjalanan || '|' || JumlahPenumpang || '|' || Asal || '|' || Tujuan || '|' || CB FROM Process_LogPenumpang WHERE KodeLog = @p0", k))
        End Using
    End Sub

    <Fact>
    Public Sub DaftarNamaDriverListsDriversWithTheirBranch()
        Using db As New TestDb()
            ' Only employees of type Supir and Driver are expected; E3 (Kenek) is left out. E2 has
            ' no web user, so it has no branch.
            db.Exec("INSERT INTO Administration_Employee (KodeKaryawan, TipeKaryawan, Nama, CB, CO) VALUES ('E1', 'Supir', 'Budi', 'hr', '2024-01-01'), ('E2', 'Driver', 'Joko', 'hr', '2024-01-01'), ('E3', 'Kenek', 'Asep', 'hr', '2024-01-01')")
            db.Exec("INSERT INTO Security_WebUser (UserId, EmployeeCode, BranchCode) VALUES ('budi', 'E1', 'JKT'), ('asep', 'E3', 'BDG')")
            Dim l = New Service1().DaftarNamaDriver("u1", TestDb.Auth, TestDb.Code)
            ' E2's branch comes back empty, not Nothing, which leaves the trailing space in "E2
            ' Joko ".
            Assert.Equal({"E1 Budi JKT", "E2 Joko "}, l.Select(Function(x) x.Kode & " " & x.Nama & " " & x.Cabang))
        End Using
    End Sub

    <Fact>
    Public Sub ManifestPerjalananDriverCountsPassengersPerAgentOnTheCurrentTrip()
        Using db As New TestDb("DR01")
            db.Exec("INSERT INTO Administration_Bus (KodeBus, NoPlatKendaraan) VALUES ('B1', 'B 1234 XY'), ('B2', 'B 9 Z')")
            db.Exec("INSERT INTO Administration_Agent (KodeAgen, NamaAgen) VALUES ('A1', 'Agen Satu'), ('A2', 'Agen Dua')")
            db.Exec("INSERT INTO Administration_PickupPoint (KodePickup, PickupPoint) VALUES ('P1', 'Pulo Gebang')")
            db.Exec("INSERT INTO Administration_DestinationPoint (KodeDestinasi, DestinationPoint) VALUES ('D1', 'Semarang'), ('D2', 'Solo')")
            ' T-NOW left an hour ago under DR01 and counts as the current trip. T-PAST (yesterday)
            ' and T-OTHER (another driver) must not be counted.
            Trip(db, "T-NOW", "B1", "DR01", Date.Now.AddHours(-1))
            Trip(db, "T-PAST", "B2", "DR01", Date.Now.AddDays(-1))
            Trip(db, "T-OTHER", "B2", "DR09", Date.Now.AddHours(-1))
            ' On T-NOW, seats 1 and 2 (Refund NULL and 'No') count for A1 to D1, and seat 3 counts
            ' for A2 to D2. Seat 4 is refunded and is dropped, so no A2 to Semarang line appears.
            db.Exec("INSERT INTO Process_Tiket (KodePerjalanan, NomorBangku, KodePickup, KodeDestinasi, KodeAgen, Refund) VALUES " &
                    "('T-NOW', '1', 'P1', 'D1', 'A1', NULL), ('T-NOW', '2', 'P1', 'D1', 'A1', 'No'), ('T-NOW', '3', 'P1', 'D2', 'A2', NULL), ('T-NOW', '4', 'P1', 'D1', 'A2', 'Yes'), " &
                    "('T-PAST', '1', 'P1', 'D1', 'A1', NULL), ('T-OTHER', '1', 'P1', 'D1', 'A1', NULL)")
            Dim r = New Service1().ManifestPerjalananDriver("u1", TestDb.Auth, TestDb.Code)
            Assert.Equal("B 1234 XY", r.BusId)
            Assert.Equal({"Pulo Gebang - Semarang|Agen Satu|2", "Pulo Gebang - Solo|Agen Dua|1"}, r.ManifestDetail.Select(Function(x) x.Route & "|" & x.NamaAgen & "|" & x.Jumlah))
            ' The call is logged in Process_Test with the authentication and code values masked as
            ' ***.
            Assert.Equal("ManifestPerjalananDriver/?userid=u1&authentication=***&code=***", db.Scalar("SELECT TestString FROM Process_Test"))
        End Using
    End Sub

    <Fact>
    Public Sub WrongAuthenticationOrCodeGetsTheFailureResult()
        Using db As New TestDb()
            Dim svc As New Service1()
            ' Each endpoint reports failure in its own shape: _Failed in KodeLog, Nothing, a
            ' result with BusId Nothing, an empty list, or _Failed in Result. The last call fails
            ' on Code alone.
            Assert.Equal(CommonCode._Failed, svc.LogPenumpang(New LogPenumpang With {.UserId = "u1", .Authentication = "bad", .Code = TestDb.Code}).KodeLog)
            Assert.Null(svc.ReminderServiceBus("u1", "bad", TestDb.Code))
            Assert.Null(svc.ManifestPerjalananDriver("u1", "bad", TestDb.Code).BusId)
            Assert.Empty(svc.DaftarDriverReport("u1", "bad", TestDb.Code))
            Assert.Equal(CommonCode._Failed, svc.DriverReport(New DriverReport With {.UserId = "u1", .Authentication = TestDb.Auth, .Code = "bad"}).Result)
        End Using
    End Sub

End Class
