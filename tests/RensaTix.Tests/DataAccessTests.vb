''' <summary>
''' The generated data-access methods the jobs rest on, through the project's own data-access classes on the SQLite stand-in.
''' </summary>
Public Class DataAccessTests

    <Fact>
    Public Sub InsertThenGetDataByKeyReadsTypedValuesAndNulls()
        Using db As New TestDb()
            Dim status As New Administration_Status(Common.ConnectionString)
            Dim created As New Date(2026, 3, 4, 5, 6, 7)
            ' The arguments are key, name, CB, CO, MB and MO. Passing Nothing for MB and MO stores
            ' NULL.
            Assert.Equal(RESULTTYPE.SUCCESS, status.Insert("01", "Diterima", "admin", created, Nothing, Nothing).Result)
            Assert.True(status.GetDataByKey("01").IsHasResult)
            Assert.Equal("Diterima", status.Row.NamaStatus)
            ' CO reads back as a nullable Date equal to the inserted time, seconds included. The
            ' NULL MB reads as Nothing and MO as an empty nullable.
            Assert.Equal(created, status.Row.CO.Value)
            Assert.Null(status.Row.MB)
            Assert.False(status.Row.MO.HasValue)
            Assert.False(status.GetDataByKey("02").IsHasResult)
        End Using
    End Sub

    <Fact>
    Public Sub FilterTopNUpdateAndDelete()
        Using db As New TestDb()
            db.Exec("INSERT INTO Administration_Status (KodeStatus, NamaStatus, CB, CO) VALUES ('01','A','x','2026-01-01 10:00:00'), ('02','B','x','2026-01-02 10:00:00'), ('03','C','x','2026-01-03 10:00:00')")
            Dim status As New Administration_Status(Common.ConnectionString)
            ' The filter is a raw SQL fragment and may carry its own order by. With N = 1 and a
            ' descending order, only 03 is returned.
            Assert.True(status.GetDataFilterTopN("KodeStatus like '0%' order by KodeStatus desc", 1).IsHasResult)
            Assert.Equal(1, status.RowCount)
            Assert.Equal("03", status.Row.KodeStatus)

            ' The SQL Server expression convert(..., 112), which gives yyyymmdd, has to work on
            ' the SQLite store too.
            Assert.True(status.GetDataFilter("convert(varchar(20), CO, 112) = '20260102'").IsHasResult)
            Assert.Equal("B", status.Row.NamaStatus)

            ' The first argument is the where clause and the second the set clause.
            status.UpdateFilter("KodeStatus = '01'", "NamaStatus = 'A2'")
            Assert.Equal("A2", db.Scalar("SELECT NamaStatus FROM Administration_Status WHERE KodeStatus = '01'"))

            ' BeginUpdate loads the row into UpdateRow, and Update writes UpdateRow back.
            Assert.Equal(RESULTTYPE.SUCCESS, status.BeginUpdate("02").Result)
            status.UpdateRow.NamaStatus = "B2"
            Assert.Equal(RESULTTYPE.SUCCESS, status.Update().Result)
            Assert.Equal("B2", db.Scalar("SELECT NamaStatus FROM Administration_Status WHERE KodeStatus = '02'"))
            ' A missing key gives EMPTY and leaves an UpdateRow with its fields unset.
            Assert.Equal(RESULTTYPE.EMPTY, status.BeginUpdate("09").Result)
            Assert.Null(status.UpdateRow.NamaStatus)

            ' An update that changes the key reads the row back by its new key and keeps that key for the next update.
            status.BeginUpdate("01")
            status.UpdateRow.KodeStatus = "04"
            Assert.True(status.Update().IsHasResult)
            Assert.Equal("04", status.Row.KodeStatus)
            status.UpdateRow.NamaStatus = "A3"
            status.Update()
            Assert.Equal("A3", db.Scalar("SELECT NamaStatus FROM Administration_Status WHERE KodeStatus = '04'"))

            ' The rows are now 02, 03 and 04, so deleting 03 leaves 2.
            Assert.True(status.DeleteFilter("KodeStatus = '03'").IsHasResult)
            Assert.Equal(2L, db.Scalar("SELECT COUNT(*) FROM Administration_Status"))
        End Using
    End Sub

    <Fact>
    Public Sub InsertIntoAnIdentityTableReturnsTheNewId()
        Using db As New TestDb()
            Dim claims As New Process_ClaimBon(Common.ConnectionString)
            claims.Insert("u1", Date.Now, Nothing, Nothing, "u1", Date.Today, "0", "0", "Upload", Nothing, Nothing, 1000D, "first")
            ' The first insert took id 1, so this one gets 2. Row is then reloaded as the newly
            ' inserted claim.
            Assert.Equal(RESULTTYPE.SUCCESS, claims.Insert("u1", Date.Now, Nothing, Nothing, "u1", Date.Today, "0", "0", "Upload", Nothing, Nothing, 2500D, "second").Result)
            Assert.Equal(2, claims.Row.Idx)
            Assert.Equal(2500D, claims.Row.Nominal.Value)
        End Using
    End Sub

End Class
