' Ticket rows are staged from positional value arrays into the InsertRow list and then written in
' a single SqlBulkCopy to the Process_Tiket table. Callers add rows with AddToInsertRow one or
' more times, then call BulkInsert, which sends everything staged and empties the list only when
' the write succeeds. The bulk write either opens its own connection or joins the shared
' SqlTransObj connection and transaction. AssignResult fills Rows from a data reader using the
' same 30-column order, and IsKeyAvailable looks up a trip and seat through GetDataByKey.
Imports System.Data.SqlClient
Partial Public Class Process_Tiket

    ''' <summary>
    ''' Items must hold exactly 30 values in column order, with vbNullChar marking a value to be
    ''' stored as Nothing. A wrong length or a failed conversion is caught, and the method returns
    ''' Nothing without adding the row, because the Add call comes last.
    ''' </summary>
    Public Function AddToInsertRow(Items() As Object) As Process_TiketRow
        Try
            If Items.Length <> 30 Then Throw New Exception("Length not matched")
            Dim row As New Process_TiketRow
            row.KodeTiket = Items(0)
            row.KodePerjalanan = Items(1)
            row.NomorBangku = Items(2)
            row.NamaPenumpang = IIf(Items(3) = vbNullChar, Nothing, Items(3))
            row.NoHP = IIf(Items(4) = vbNullChar, Nothing, Items(4))
            ' Typed fields such as Harga and the dates are checked with vbNullChar.Equals, which
            ' is False for any non-string value and never converts it. A late-bound = between a
            ' Date or Double and vbNullChar would try to convert one side and could throw.
            If vbNullChar.Equals(Items(5)) Then row.Harga = Nothing Else row.Harga = Items(5)
            row.ScanTiket = IIf(Items(6) = vbNullChar, Nothing, Items(6))
            If vbNullChar.Equals(Items(7)) Then row.TanggalScan = Nothing Else row.TanggalScan = Items(7)
            row.ScanTiketBy = IIf(Items(8) = vbNullChar, Nothing, Items(8))
            row.KodePickup = IIf(Items(9) = vbNullChar, Nothing, Items(9))
            row.KodeDestinasi = IIf(Items(10) = vbNullChar, Nothing, Items(10))
            row.KodeAgen = IIf(Items(11) = vbNullChar, Nothing, Items(11))
            row.ScanCheckPoint = IIf(Items(12) = vbNullChar, Nothing, Items(12))
            If vbNullChar.Equals(Items(13)) Then row.TanggalScanCP = Nothing Else row.TanggalScanCP = Items(13)
            row.ScanCheckPointBy = IIf(Items(14) = vbNullChar, Nothing, Items(14))
            row.ScanKuponMakan = IIf(Items(15) = vbNullChar, Nothing, Items(15))
            If vbNullChar.Equals(Items(16)) Then row.TanggalScanKM = Nothing Else row.TanggalScanKM = Items(16)
            row.ScanKuponMakanBy = IIf(Items(17) = vbNullChar, Nothing, Items(17))
            row.Refund = IIf(Items(18) = vbNullChar, Nothing, Items(18))
            row.CB = IIf(Items(19) = vbNullChar, Nothing, Items(19))
            If vbNullChar.Equals(Items(20)) Then row.CO = Nothing Else row.CO = Items(20)
            row.MB = IIf(Items(21) = vbNullChar, Nothing, Items(21))
            If vbNullChar.Equals(Items(22)) Then row.MO = Nothing Else row.MO = Items(22)
            row.BookingId = IIf(Items(23) = vbNullChar, Nothing, Items(23))
            row.BookingStatus = IIf(Items(24) = vbNullChar, Nothing, Items(24))
            row.IdentityNo = IIf(Items(25) = vbNullChar, Nothing, Items(25))
            row.IdentityType = IIf(Items(26) = vbNullChar, Nothing, Items(26))
            ' The IIf result is assigned to IdMenuMakanan with no conversion step, so a vbNullChar
            ' here leaves the field as Nothing, which differs from AssignResult, where a database
            ' null becomes 0.
            row.IdMenuMakanan = IIf(vbNullChar.Equals(Items(27)), Nothing, Items(27))
            row.PaymentNo = IIf(Items(28) = vbNullChar, Nothing, Items(28))
            If vbNullChar.Equals(Items(29)) Then row.PaymentDate = Nothing Else row.PaymentDate = Items(29)
            InsertRow.Add(row)
            Return row
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sends every staged row in one call and records the outcome in LastExecutionResult as well as
    ''' returning it. Errors are not thrown; they come back as FAILED with the exception message.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim val As New ExecutionResult
        Try
            ' The columns are added without types, and SqlBulkCopy without column mappings matches
            ' them to the destination table by position. This list and the order of values in
            ' RowArray must both follow the table's column order.
            Dim dt As New DataTable("Process_Tiket")
            dt.Columns.Add("KodeTiket")
            dt.Columns.Add("KodePerjalanan")
            dt.Columns.Add("NomorBangku")
            dt.Columns.Add("NamaPenumpang")
            dt.Columns.Add("NoHP")
            dt.Columns.Add("Harga")
            dt.Columns.Add("ScanTiket")
            dt.Columns.Add("TanggalScan")
            dt.Columns.Add("ScanTiketBy")
            dt.Columns.Add("KodePickup")
            dt.Columns.Add("KodeDestinasi")
            dt.Columns.Add("KodeAgen")
            dt.Columns.Add("ScanCheckPoint")
            dt.Columns.Add("TanggalScanCP")
            dt.Columns.Add("ScanCheckPointBy")
            dt.Columns.Add("ScanKuponMakan")
            dt.Columns.Add("TanggalScanKM")
            dt.Columns.Add("ScanKuponMakanBy")
            dt.Columns.Add("Refund")
            dt.Columns.Add("CB")
            dt.Columns.Add("CO")
            dt.Columns.Add("MB")
            dt.Columns.Add("MO")
            dt.Columns.Add("BookingId")
            dt.Columns.Add("BookingStatus")
            dt.Columns.Add("IdentityNo")
            dt.Columns.Add("IdentityType")
            dt.Columns.Add("IdMenuMakanan")
            dt.Columns.Add("PaymentNo")
            dt.Columns.Add("PaymentDate")
            ' An empty InsertRow still produces a write of zero rows, and the result is SUCCESS.
            For Each r As Process_TiketRow In InsertRow
                dt.Rows.Add(r.RowArray)
            Next
            ' With no shared transaction, a new connection is opened and closed around the copy.
            ' Otherwise the copy runs on the existing connection and transaction, and committing
            ' or rolling back is left to whoever owns SqlTransObj.
            If SqlTransObj Is Nothing Then
                Using sqlcon As New SqlConnection(ConnectionString)
                    sqlcon.Open()
                    Using bulk As New SqlBulkCopy(sqlcon)
                        bulk.DestinationTableName = "Process_Tiket"
                        bulk.WriteToServer(dt)
                    End Using
                    dt.Dispose()
                    val.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                Using bulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    bulk.DestinationTableName = "Process_Tiket"
                    bulk.WriteToServer(dt)
                End Using
                dt.Dispose()
                val.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only after a successful write, so after a failure the staged rows stay in
            ' InsertRow and a later call sends them again.
            InsertRow.Clear()
        Catch ex As Exception
            val.MessageException = ex.Message
            val.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = val
        Return val
    End Function

    ''' <summary>
    ''' Returns True when GetDataByKey finds a result for this trip and seat. Any exception is
    ''' passed on to the caller, so an error is not taken as no match.
    ''' </summary>
    Public Function IsKeyAvailable(pKodePerjalanan As String,pNomorBangku As String) As Boolean
        Try
            If GetDataByKey(pKodePerjalanan,pNomorBangku).IsHasResult = True Then Return True Else Return False
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Replaces the contents of Rows with every record the reader returns, read by ordinal 0 to 29
    ''' in the same order used for inserting. Reader errors are not caught and reach the caller.
    ''' </summary>
    Public Function AssignResult(Dr As SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read
            Dim row As New Process_TiketRow
            ' The first three columns are assigned without a DBNull check.
            row.KodeTiket = Dr(0)
            row.KodePerjalanan = Dr(1)
            row.NomorBangku = Dr(2)
            row.NamaPenumpang = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            row.NoHP = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            ' Harga goes through CDbl, so a numeric database value of any type ends up as a
            ' Double.
            If Dr.IsDBNull(5) Then row.Harga = Nothing Else row.Harga = CDbl(Dr(5))
            row.ScanTiket = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
            row.TanggalScan = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            row.ScanTiketBy = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            row.KodePickup = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            row.KodeDestinasi = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
            row.KodeAgen = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
            row.ScanCheckPoint = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
            row.TanggalScanCP = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
            row.ScanCheckPointBy = IIf(Dr.IsDBNull(14), Nothing, Dr(14))
            row.ScanKuponMakan = IIf(Dr.IsDBNull(15), Nothing, Dr(15))
            row.TanggalScanKM = IIf(Dr.IsDBNull(16), Nothing, Dr(16))
            row.ScanKuponMakanBy = IIf(Dr.IsDBNull(17), Nothing, Dr(17))
            row.Refund = IIf(Dr.IsDBNull(18), Nothing, Dr(18))
            row.CB = IIf(Dr.IsDBNull(19), Nothing, Dr(19))
            row.CO = IIf(Dr.IsDBNull(20), Nothing, Dr(20))
            row.MB = IIf(Dr.IsDBNull(21), Nothing, Dr(21))
            row.MO = IIf(Dr.IsDBNull(22), Nothing, Dr(22))
            row.BookingId = IIf(Dr.IsDBNull(23), Nothing, Dr(23))
            row.BookingStatus = IIf(Dr.IsDBNull(24), Nothing, Dr(24))
            row.IdentityNo = IIf(Dr.IsDBNull(25), Nothing, Dr(25))
            row.IdentityType = IIf(Dr.IsDBNull(26), Nothing, Dr(26))
            ' A null menu id becomes 0 rather than Nothing.
            If Dr.IsDBNull(27) Then row.IdMenuMakanan = 0 Else row.IdMenuMakanan = Dr(27)
            row.PaymentNo = IIf(Dr.IsDBNull(28), Nothing, Dr(28))
            row.PaymentDate = IIf(Dr.IsDBNull(29), Nothing, Dr(29))
            Rows.Add(row)
        End While
        ' True when at least one record was read, for example three records give Rows.Count 3 and
        ' True, and none give False.
        If Rows.Count > 0 Then Return True Else Return False
    End Function
End Class
