''' <summary>Cash deposits (titip uang).</summary>
Public Class TitipUangTests

    ''' <summary>
    ''' Inserts a deposit row directly, always dated 2024-05-03 09:15. The SQL takes the trip before
    ''' the recipient, so the arguments follow the column order rather than this helper's parameter
    ''' order.
    ''' </summary>
    Private Shared Sub Deposit(db As TestDb, kode As String, penitip As String, penerima As String, perjalanan As String, referensi As String, nominal As Decimal)
        db.Exec("INSERT INTO Process_TitipUang (KodeTitip, TanggalTitip, KodePenitip, KodePerjalanan, NominalTitip, KodePenerima, KodeReferensiTitip) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                kode, New Date(2024, 5, 3, 9, 15, 0), penitip, perjalanan, nominal, penerima, referensi)
    End Sub

    Private Shared Function NewDeposit(penerima As String, referensi As String) As TitipUang
        Return New TitipUang With {.TanggalTitip = "2024-05-04 08:00:00", .NominalTitip = "250000", .Note = "setoran", .KodePenerima = penerima,
            .KodeReferensiTitip = referensi, .Lintang = "-6.2", .Bujur = "106.8", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code}
    End Function

    <Fact>
    Public Sub TitipUangLoginChecksTheHashedPassword()
        Using db As New TestDb()
            ' The second user's hash shows that a password valid for another account still does
            ' not log in t1.
            db.Exec("INSERT INTO Security_WebUser (UserId, Password, EmployeeCode, Suspended, Active) VALUES ('t1', @p0, 'AG07', 'No', 'Yes'), ('t2', @p1, 'AG08', 'No', 'Yes')",
                    Common.SHAHash("rahasia"), Common.SHAHash("lain"))
            Dim ok As TitipUangLogin = New Service1().TitipUangLogin("t1", "rahasia", TestDb.Code)
            Assert.Equal({"Success", "t1", "AG07"}, {ok.Result, ok.UserId, ok.EmployeeCode})
            Dim wrong As TitipUangLogin = New Service1().TitipUangLogin("t1", "lain", TestDb.Code)
            ' On a wrong password, the result, user id and employee code all come back as
            ' "Failed".
            Assert.Equal({"Failed", "Failed", "Failed"}, {wrong.Result, wrong.UserId, wrong.EmployeeCode})
        End Using
    End Sub

    <Fact>
    Public Sub DaftarTitipUangReferensiListsDepositsHandedToTheOfficerNotYetReferred()
        Using db As New TestDb("DRV1")
            db.Exec("INSERT INTO Administration_Agent (KodeAgen, NamaAgen) VALUES ('AG01', 'Agen Pulo Gebang'), ('AG02', 'Agen Bekasi')")
            ' Only this deposit should be listed: it goes to DRV1, and no later deposit refers to
            ' it.
            Deposit(db, "TU24050001", "AG01", "DRV1", "J1", Nothing, 150000)
            Deposit(db, "TU24050002", "AG02", "DRV1", "J1", Nothing, 90000)
            ' This deposit refers to TU24050002, which removes TU24050002 from DRV1's list.
            Deposit(db, "TU24050003", "DRV1", "DRV2", "J1", "TU24050002", 90000)
            ' This deposit goes to DRV2, so DRV1's list leaves it out.
            Deposit(db, "TU24050004", "AG02", "DRV2", "J2", Nothing, 70000)
            Dim list As List(Of DaftarTitipUangReferensi) = New Service1().DaftarTitipUangReferensi("u1", TestDb.Auth, TestDb.Code)
            Dim r As DaftarTitipUangReferensi = Assert.Single(list)
            ' Nama is the depositor's agent name looked up through KodePenitip, and Tanggal is cut
            ' to the minute.
            Assert.Equal({"TU24050001", "Agen Pulo Gebang", "2024-05-03 09:15"}, {r.Kode, r.Nama, r.Tanggal})
            Assert.Equal(150000.0, r.Nominal)
            ' A wrong code gives an empty list, not an error.
            Assert.Empty(New Service1().DaftarTitipUangReferensi("u1", TestDb.Auth, "wrong-code"))
        End Using
    End Sub

    <Fact>
    Public Sub TitipUangTakesTheDriversTripOfTodayAndCountsTheNumberUp()
        Using db As New TestDb("AG01")
            ' The prefix uses the current year and month because the service numbers deposits from
            ' the current date.
            Dim prefix As String = "TU" & Date.Now.ToString("yyMM")
            ' Only J-TODAY is both DRV1's trip and today. J-TOMORROW is a day late, and J-OTHER
            ' belongs to DRV2.
            db.Exec("INSERT INTO Process_Jadwal (KodePerjalanan, KodeRute, KodeDriver, WaktuKeberangkatan) VALUES ('J-TODAY', 'R1', 'DRV1', @p0), ('J-TOMORROW', 'R1', 'DRV1', @p1), ('J-OTHER', 'R1', 'DRV2', @p0)",
                    Date.Today.AddHours(20), Date.Today.AddDays(1).AddHours(8))
            Deposit(db, prefix & "0007", "AG01", "DRV2", "J-OTHER", Nothing, 1000)
            ' This code has a different prefix, so it does not count. The next number is 0007 + 1
            ' = 0008, not 0043.
            Deposit(db, "TU99010042", "AG01", "DRV2", "J-OTHER", Nothing, 1000)
            Deposit(db, "TUREF", "AG02", "AG01", "J-REF", Nothing, 1000)
            Dim res As TitipUangExecution = New Service1().TitipUang(NewDeposit("DRV1", "TUREF"))
            Assert.Equal({"Success", prefix & "0008"}, {res.Result, res.KodeTitip})
            ' The depositor is stored as AG01, matching the TestDb argument, and CB holds the
            ' request's UserId.
            Assert.Equal("2024-05-04 08:00:00|AG01|J-TODAY|250000|setoran|DRV1|TUREF|-6.2|106.8|u1",
                         db.Scalar("SELECT TanggalTitip || '|' || KodePenitip || '|' || KodePerjalanan || '|' || NominalTitip || '|' || Note || '|' || KodePenerima || '|' || KodeReferensiTitip || '|' || Lintang || '|' || Bujur || '|' || CB FROM Process_TitipUang WHERE KodeTitip = @p0", res.KodeTitip))
            ' Each insert moves the counter on, so a second call gets 0009.
            Assert.Equal(prefix & "0009", New Service1().TitipUang(NewDeposit("DRV1", "TUREF")).KodeTitip)
        End Using
    End Sub

    <Fact>
    Public Sub TitipUangTakesTheReferredDepositsTripWhenTheDriverHasNoTripToday()
        Using db As New TestDb("AG01")
            ' DRV1's only trip is tomorrow, so the trip must come from the referred deposit
            ' instead.
            db.Exec("INSERT INTO Process_Jadwal (KodePerjalanan, KodeRute, KodeDriver, WaktuKeberangkatan) VALUES ('J-OTHER', 'R1', 'DRV2', @p0), ('J-TOMORROW', 'R1', 'DRV1', @p1)",
                    Date.Today.AddHours(20), Date.Today.AddDays(1).AddHours(8))
            Deposit(db, "TUREF1", "AG02", "AG01", "J-REF1", Nothing, 1000)
            Deposit(db, "TUREF2", "AG02", "AG01", "J-REF2", Nothing, 1000)
            Dim res As TitipUangExecution = New Service1().TitipUang(NewDeposit("DRV1", "TUREF2"))
            Assert.Equal("Success", res.Result)
            ' The trip is taken from TUREF2, the deposit named as the reference, not from TUREF1.
            Assert.Equal("J-REF2", db.Scalar("SELECT KodePerjalanan FROM Process_TitipUang WHERE KodeTitip = @p0", res.KodeTitip))
        End Using
    End Sub

    <Fact>
    Public Sub TitipUangWithAWrongAuthenticationWritesNothing()
        Using db As New TestDb()
            Dim p As TitipUang = NewDeposit("DRV1", Nothing)
            p.Authentication = "not-the-hash"
            Dim res As TitipUangExecution = New Service1().TitipUang(p)
            ' A bad authentication hash gives "Failed" for both the result and the code.
            Assert.Equal({"Failed", "Failed"}, {res.Result, res.KodeTitip})
            ' The expected count is a Long, because it is compared as the value that Scalar
            ' returns.
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM Process_TitipUang"))
        End Using
    End Sub

End Class
