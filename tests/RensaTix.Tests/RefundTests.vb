''' <summary>
''' Tests ticket refunds in Service1: RefundTiketConfirmation previews a refund and RefundTiket
''' confirms it. Refunds seeds trips, tickets and prepared refund rows, reusing the TicketTests
''' helpers. Each test checks the replies and the rows left behind, including the refusals for
''' scanned, unallowed, expired, unknown and unauthenticated requests.
''' </summary>
Public Class RefundTests

    ''' <summary>Tickets on trips BS0001/BS0002 (in three days) and BS0003 (yesterday), and the refunds the office prepared.</summary>
    Private Shared Sub Refunds(db As TestDb)
        TicketTests.Trips(db)
        ' BS0003 left yesterday at 07:00, so its ticket KT4 counts as expired.
        db.Exec("INSERT INTO Process_Jadwal (KodePerjalanan, KodeRute, KodeBus, WaktuKeberangkatan) VALUES ('BS0003', 'R1', 'B1', @p0)", Date.Today.AddDays(-1).AddHours(7))
        TicketTests.Ticket(db, "KT1", "BS0001", "C3", "Budi")
        TicketTests.Ticket(db, "KT2", "BS0001", "C4", "Sari")
        TicketTests.Ticket(db, "KT3", "BS0002", "A1", "Ani", scan:="Yes")
        TicketTests.Ticket(db, "KT4", "BS0003", "C3", "Dodi")
        ' Every ticket but KT2 is allowed a refund; KT2 triggers the "not allowed" refusal.
        db.Exec("UPDATE Process_Tiket SET Refund = 'Yes' WHERE KodeTiket <> 'KT2'")
        ' Only KT1 belongs to a booking, and that decides whether a refund keeps the ticket or
        ' deletes it.
        db.Exec("UPDATE Process_Tiket SET BookingId = 'BK1' WHERE KodeTiket = 'KT1'")
        ' RF1 and RF3 both match KT1's trip, seat and passenger but differ in agent and value; the
        ' tests expect RF1's 200000 and never RF3's 90000.
        db.Exec("INSERT INTO Process_Refund (KodeRefund, KodePerjalanan, NomorBangku, NamaPenumpang, NoHP, KodeAgen, RefundValue, Confirmed) VALUES " &
                "('RF1', 'BS0001', 'C3', 'Budi', '0811', 'AG01', 200000, 'No'), ('RF2', 'BS0001', 'C4', 'Sari', '0811', 'AG01', 175000, 'No'), ('RF3', 'BS0001', 'C3', 'Budi', '0811', 'AG02', 90000, 'No')")
    End Sub

    <Fact>
    Public Sub RefundTiketConfirmationShowsTheRefundValue()
        Using db As New TestDb()
            Refunds(db)
            Dim r = New Service1().RefundTiketConfirmation("KT1", "u1", TestDb.Auth, TestDb.Code)
            ' Seat C3 comes back as "3", and RefundValue is RF1's value, not RF3's.
            Assert.Equal({"Success", "", "KT1", "Budi", "JAKARTA - SURABAYA", "KAMPUNG RAMBUTAN", "3", "250000", "200000", "TERMINAL BUNGURASIH", "B 1234 XY"},
                         {r.Result, r.Message, r.KodeTiket, r.NamaPenumpang, r.AsalTujuan, r.PickupPoint, r.NomorBangku, r.Harga, r.RefundValue, r.DestinationPoint, r.NoPlatKendaraan})
        End Using
    End Sub

    <Fact>
    Public Sub RefundTiketConfirmationRefusesScannedNotAllowedAndPastTickets()
        Using db As New TestDb()
            Refunds(db)
            Dim svc As New Service1()
            Dim m = {"KT3", "KT2", "KT4", "KT9"}.Select(Function(k) svc.RefundTiketConfirmation(k, "u1", TestDb.Auth, TestDb.Code)).ToList()
            Assert.All(m, Sub(x) Assert.Equal("Failed", x.Result))
            ' Messages follow the input order; KT9 has no row, so its message names the code.
            Assert.Equal({"Tiket sudah di-scan keberangkatan. Tidak bisa di-refund", "Tiket belum diizinkan Refund. Silahkan lapor Admin Pusat",
                          "Jadwal Keberangkatan sudah Expired. Tidak bisa melakukan refund", "(KT9) Kode Tiket tidak ditemukan"}, m.Select(Function(x) x.Message).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub RefundTiketConfirmsAndFreesABookedSeatOrDeletesTheTicket()
        Using db As New TestDb()
            Refunds(db)
            Dim svc As New Service1()
            Dim r = svc.RefundTiket(New RefundTiket With {.KodeTiket = "KT1", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code})
            Assert.Equal("Success", r.Result)
            ' The expected text uses the same "#,###.##" format, so it matches under any current
            ' culture.
            Assert.Equal({"Kode Refund : RF1", "Refund Value : Rp. " & 200000.0.ToString("#,###.##")}, r.MessageList.ToArray())
            ' KT1 stays because it has a booking; its seat number becomes its own ticket code,
            ' which frees seat C3, and MB holds AG01.
            Assert.Equal("KT1|AG01", db.Scalar("SELECT NomorBangku||'|'||MB FROM Process_Tiket WHERE KodeTiket='KT1' AND MO IS NOT NULL"))
            r = svc.RefundTiket(New RefundTiket With {.KodeTiket = "KT2", .UserId = "u1", .Authentication = TestDb.Auth, .Code = TestDb.Code})
            Assert.Equal("Kode Refund : RF2", r.MessageList(0))
            ' KT2 had no booking, so its refund deletes the ticket row.
            Assert.Equal("KT1,KT3,KT4", db.Scalar("SELECT group_concat(KodeTiket) FROM (SELECT KodeTiket FROM Process_Tiket ORDER BY KodeTiket)"))
            ' Each refund confirms only one refund row and records the user id; RF3 stays
            ' unconfirmed.
            Assert.Equal("RF1:Yes:u1,RF2:Yes:u1,RF3:No:", db.Scalar("SELECT group_concat(KodeRefund||':'||Confirmed||':'||COALESCE(ConfirmedBy,'')) FROM (SELECT * FROM Process_Refund WHERE KodeRefund = 'RF3' OR ConfirmedOn IS NOT NULL ORDER BY KodeRefund)"))
        End Using
    End Sub

    <Fact>
    Public Sub WrongAuthenticationGetsTheFailureResult()
        Using db As New TestDb()
            Refunds(db)
            Dim svc As New Service1()
            Dim c = svc.RefundTiketConfirmation("KT1", "u1", "wrong", TestDb.Code)
            ' Failed authentication returns no message at all, unlike the business refusals.
            Assert.Equal({"Failed", Nothing}, {c.Result, c.Message})
            Dim r = svc.RefundTiket(New RefundTiket With {.KodeTiket = "KT1", .UserId = "u1", .Authentication = "wrong", .Code = TestDb.Code})
            Assert.Equal("Failed", r.Result)
            Assert.Null(r.MessageList)
            Assert.Equal("Failed", svc.RefundTiket(New RefundTiket With {.KodeTiket = "KT1", .UserId = "u1", .Authentication = TestDb.Auth, .Code = "bad code"}).Result)
            ' No failed call may confirm any refund.
            Assert.Equal(0L, db.Scalar("SELECT count(*) FROM Process_Refund WHERE Confirmed = 'Yes'"))
        End Using
    End Sub

End Class
