''' <summary>
''' Checks Service1's seat and settings lookups against rows each test writes into a fresh TestDb: a
''' bus type's seat letter, seat numbers looked up from an order number and back, and two image
''' folders read from Security_AppConfig.
''' </summary>
Public Class SeatLookupTests

    <Fact>
    Public Sub GetKodeBangkuBusReadsTheBusTypesSeatCode()
        Using db As New TestDb()
            db.Exec("INSERT INTO Helper_KodeBangkuBus (KodeTipeBus, KodeBangku) VALUES ('EDD-36', 'D'), ('EXE-20', 'E')")
            Assert.Equal("E", New Service1().GetKodeBangkuBus("EXE-20"))
            ' An unknown bus type is expected to give an empty string, not Nothing.
            Assert.Equal("", New Service1().GetKodeBangkuBus("NONE"))
        End Using
    End Sub

    <Fact>
    Public Sub GetNoBangkuBusLooksUpBothDirections()
        Using db As New TestDb()
            db.Exec("INSERT INTO Helper_NoBangkuBus (NoUrut, KodeTipeBus, NoBangku) VALUES (1, 'EDD-36', '1A'), (2, 'EDD-36', '1B'), (2, 'EXE-20', '2X')")
            Dim svc As New Service1()
            ' True maps order number 2 of EDD-36 to 1B; False maps EXE-20's 2X back to 2, with the
            ' bus type keeping apart the two rows numbered 2.
            Assert.Equal("1B", svc.GetNoBangkuBus("EDD-36", "2", True))
            Assert.Equal("2", svc.GetNoBangkuBus("EXE-20", "2X", False))
        End Using
    End Sub

    <Fact>
    Public Sub ImageFoldersComeFromAppConfig()
        Using db As New TestDb()
            db.Config("DriverReportImageUrl", "/data/report/")
            db.Config("AbsensiDriverImageUrl", "/data/absen/")
            Dim svc As New Service1()
            Assert.Equal("/data/report/", svc.GetDriverReportImageUrl())
            Assert.Equal("/data/absen/", svc.GetAbsensiDriverImageUrl())
        End Using
    End Sub

End Class
