' Writes one edited ticket row back to SQL Server. The row is found by the journey code and seat
' number held in pkKodePerjalanan and pkNomorBangku, and every new column value comes from
' UpdateRow. Update either builds and opens its own command and connection, or, when SqlTransObj
' is set, reuses that object's shared command so the statement runs inside the caller's
' transaction. Both paths fill the same 32 positional parameters and pass the reader to
' AssignResult. After a successful run the key fields are moved to the row's new key, and the
' outcome is returned and also kept in LastExecutionResult.
Imports System
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class Process_Tiket

        ''' <summary>
        ''' Errors raised inside the Try block are reported as a FAILED ExecutionResult rather than
        ''' thrown. The key checks and the standalone connection setup happen before that block. The
        ''' two key fields and UpdateRow are read directly, so they have to be set before calling.
        ''' </summary>
        Public Function Update() As ExecutionResult

            '----- Periksa apakah primary key ada nilainya atau tidak
            If pkKodePerjalanan = Nothing Then
                ' When the journey-code key compares equal to Nothing, a new ExecutionResult is
                ' returned as its constructor leaves it. No database work is done and
                ' LastExecutionResult is not touched.
                Update = New ExecutionResult()
                Exit function
            End If
            ' The seat-number key gets the same early exit, because both key parts are bound as
            ' the first two parameters below.
            If pkNomorBangku = Nothing Then
                Update = New ExecutionResult()
                Exit function
            End If
   

            '----- Buat objek ExecutionResult
            Dim Result As New ExecutionResult()

            '----- Deklarasi variabel -----
            Dim SqlCmd As System.Data.SqlClient.SqlCommand = Nothing
            ' Declared before the Try so the Catch block can close a reader that was already
            ' opened when an exception occurred.
            Dim SqlDR As System.Data.SqlClient.SqlDataReader = Nothing

            '----- Jika tidak menggunakan transaksi (standalone) -----
            If SqlTransObj Is Nothing Then
                ' On the standalone path this call owns a fresh command and a connection built
                ' from ConnectionString, and it releases both at the end of Update.
                SqlCmd = New System.Data.SqlClient.SqlCommand()
                SqlCmd.Connection = New  System.Data.SqlClient.SqlConnection(ConnectionString)
                SqlCmd.CommandType = CommandType.Text
                SqlCmd.CommandTimeout = Common.CommandTimeout
                ' FProcess_TiketU supplies the statement text on both paths, so its parameter
                ' names have to match the names added below.
                SqlCmd.CommandText = FProcess_TiketU
                ' Open runs before the Try block, so a connection failure propagates to the caller
                ' instead of coming back as a FAILED result.
                SqlCmd.Connection.Open()

            '----- Jika menggunakan transaksi (transaction-command) -----
            Else
                ' On the transaction path only the type, timeout and text are set on SqlTransObj's
                ' command. Its connection and transaction are whatever SqlTransObj already holds,
                ' and nothing here opens or closes them.
                SqlTransObj.SqlCmd.CommandType = CommandType.Text
                SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
                SqlTransObj.SqlCmd.CommandText = FProcess_TiketU
            End If


            Try
                ' The check is repeated because the two paths use different command objects. Only
                ' the standalone path calls GetDataByKey with the current keys before binding; the
                ' transaction path skips it.
                If SqlTransObj Is Nothing Then
                    '----- Ambil data lama -----
                    GetDataByKey(pkKodePerjalanan,pkNomorBangku)

                    '----- Buat parameter -----
                    SqlCmd.Parameters.Add("@pkKodePerjalanan",SqlDbType.VarChar)
                    ' Parameters are read back by index, so each Add must stay directly before its
                    ' indexed assignment. Inserting or reordering an Add shifts every later index.
                    ' The first two parameters carry the key the row has now.
                    SqlCmd.Parameters(0).Value = pkKodePerjalanan
                    SqlCmd.Parameters.Add("@pkNomorBangku",SqlDbType.VarChar)
                    SqlCmd.Parameters(1).Value = pkNomorBangku
     
                    '----- Buat parameter untuk setiap kolom yang bisa di-update. Value datanya menggunakan data baru
                    '----- (dari UpdateRow), PK menggunakan data lama. 
                    SqlCmd.Parameters.Add("@pKodeTiket",SqlDbType.VarChar)
                    ' KodeTiket and the two new key parts at indexes 2 to 4 are passed as they
                    ' are, without the DBNull mapping used for the remaining columns.
                    SqlCmd.Parameters(2).Value = UpdateRow.KodeTiket
                    SqlCmd.Parameters.Add("@ppkKodePerjalanan",SqlDbType.VarChar)
                    ' @ppkKodePerjalanan and @ppkNomorBangku carry the new key from UpdateRow,
                    ' while the @pk pair carries the old one, so one statement can change the
                    ' row's key. When UpdateRow keeps the same key, both pairs hold equal values.
                    SqlCmd.Parameters(3).Value = UpdateRow.KodePerjalanan
                    SqlCmd.Parameters.Add("@ppkNomorBangku",SqlDbType.VarChar)
                    SqlCmd.Parameters(4).Value = UpdateRow.NomorBangku
                    SqlCmd.Parameters.Add("@pNamaPenumpang",SqlDbType.VarChar)
                    ' IIf turns a member that is Nothing into DBNull.Value, which ADO.NET sends as
                    ' SQL NULL. IIf evaluates both branches and returns Object, so the parameter
                    ' receives the value boxed.
                    SqlCmd.Parameters(5).Value = IIf( UpdateRow.NamaPenumpang is Nothing, DBNull.Value, UpdateRow.NamaPenumpang)
                    SqlCmd.Parameters.Add("@pNoHP",SqlDbType.VarChar)
                    SqlCmd.Parameters(6).Value = IIf( UpdateRow.NoHP is Nothing, DBNull.Value, UpdateRow.NoHP)
                    SqlCmd.Parameters.Add("@pHarga",SqlDbType.Decimal)
                    ' Harga is bound as Decimal. For every parameter, the declared SqlDbType
                    ' decides how the boxed value is converted when the command runs.
                    SqlCmd.Parameters(7).Value = IIf( UpdateRow.Harga is Nothing, DBNull.Value, UpdateRow.Harga)
                    SqlCmd.Parameters.Add("@pScanTiket",SqlDbType.VarChar)
                    SqlCmd.Parameters(8).Value = IIf( UpdateRow.ScanTiket is Nothing, DBNull.Value, UpdateRow.ScanTiket)
                    SqlCmd.Parameters.Add("@pTanggalScan",SqlDbType.DateTime)
                    SqlCmd.Parameters(9).Value = IIf( UpdateRow.TanggalScan is Nothing, DBNull.Value, UpdateRow.TanggalScan)
                    SqlCmd.Parameters.Add("@pScanTiketBy",SqlDbType.VarChar)
                    SqlCmd.Parameters(10).Value = IIf( UpdateRow.ScanTiketBy is Nothing, DBNull.Value, UpdateRow.ScanTiketBy)
                    SqlCmd.Parameters.Add("@pKodePickup",SqlDbType.VarChar)
                    SqlCmd.Parameters(11).Value = IIf( UpdateRow.KodePickup is Nothing, DBNull.Value, UpdateRow.KodePickup)
                    SqlCmd.Parameters.Add("@pKodeDestinasi",SqlDbType.VarChar)
                    SqlCmd.Parameters(12).Value = IIf( UpdateRow.KodeDestinasi is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                    SqlCmd.Parameters.Add("@pKodeAgen",SqlDbType.VarChar)
                    SqlCmd.Parameters(13).Value = IIf( UpdateRow.KodeAgen is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                    SqlCmd.Parameters.Add("@pScanCheckPoint",SqlDbType.VarChar)
                    SqlCmd.Parameters(14).Value = IIf( UpdateRow.ScanCheckPoint is Nothing, DBNull.Value, UpdateRow.ScanCheckPoint)
                    SqlCmd.Parameters.Add("@pTanggalScanCP",SqlDbType.DateTime)
                    SqlCmd.Parameters(15).Value = IIf( UpdateRow.TanggalScanCP is Nothing, DBNull.Value, UpdateRow.TanggalScanCP)
                    SqlCmd.Parameters.Add("@pScanCheckPointBy",SqlDbType.VarChar)
                    SqlCmd.Parameters(16).Value = IIf( UpdateRow.ScanCheckPointBy is Nothing, DBNull.Value, UpdateRow.ScanCheckPointBy)
                    SqlCmd.Parameters.Add("@pScanKuponMakan",SqlDbType.VarChar)
                    SqlCmd.Parameters(17).Value = IIf( UpdateRow.ScanKuponMakan is Nothing, DBNull.Value, UpdateRow.ScanKuponMakan)
                    SqlCmd.Parameters.Add("@pTanggalScanKM",SqlDbType.DateTime)
                    SqlCmd.Parameters(18).Value = IIf( UpdateRow.TanggalScanKM is Nothing, DBNull.Value, UpdateRow.TanggalScanKM)
                    SqlCmd.Parameters.Add("@pScanKuponMakanBy",SqlDbType.VarChar)
                    SqlCmd.Parameters(19).Value = IIf( UpdateRow.ScanKuponMakanBy is Nothing, DBNull.Value, UpdateRow.ScanKuponMakanBy)
                    SqlCmd.Parameters.Add("@pRefund",SqlDbType.VarChar)
                    SqlCmd.Parameters(20).Value = IIf( UpdateRow.Refund is Nothing, DBNull.Value, UpdateRow.Refund)
                    SqlCmd.Parameters.Add("@pCB",SqlDbType.VarChar)
                    SqlCmd.Parameters(21).Value = IIf( UpdateRow.CB is Nothing, DBNull.Value, UpdateRow.CB)
                    SqlCmd.Parameters.Add("@pCO",SqlDbType.DateTime)
                    SqlCmd.Parameters(22).Value = IIf( UpdateRow.CO is Nothing, DBNull.Value, UpdateRow.CO)
                    SqlCmd.Parameters.Add("@pMB",SqlDbType.VarChar)
                    SqlCmd.Parameters(23).Value = IIf( UpdateRow.MB is Nothing, DBNull.Value, UpdateRow.MB)
                    SqlCmd.Parameters.Add("@pMO",SqlDbType.DateTime)
                    SqlCmd.Parameters(24).Value = IIf( UpdateRow.MO is Nothing, DBNull.Value, UpdateRow.MO)
                    SqlCmd.Parameters.Add("@pBookingId",SqlDbType.VarChar)
                    SqlCmd.Parameters(25).Value = IIf( UpdateRow.BookingId is Nothing, DBNull.Value, UpdateRow.BookingId)
                    SqlCmd.Parameters.Add("@pBookingStatus",SqlDbType.VarChar)
                    SqlCmd.Parameters(26).Value = IIf( UpdateRow.BookingStatus is Nothing, DBNull.Value, UpdateRow.BookingStatus)
                    SqlCmd.Parameters.Add("@pIdentityNo",SqlDbType.VarChar)
                    SqlCmd.Parameters(27).Value = IIf( UpdateRow.IdentityNo is Nothing, DBNull.Value, UpdateRow.IdentityNo)
                    SqlCmd.Parameters.Add("@pIdentityType",SqlDbType.VarChar)
                    SqlCmd.Parameters(28).Value = IIf( UpdateRow.IdentityType is Nothing, DBNull.Value, UpdateRow.IdentityType)
                    SqlCmd.Parameters.Add("@pIdMenuMakanan",SqlDbType.Int)
                    ' CObj boxes IdMenuMakanan so the Is Nothing test can be applied to it. Only a
                    ' member that boxes to Nothing becomes DBNull.
                    SqlCmd.Parameters(29).Value = IIf( CObj(UpdateRow.IdMenuMakanan) is Nothing, DBNull.Value, UpdateRow.IdMenuMakanan)
                    SqlCmd.Parameters.Add("@pPaymentNo",SqlDbType.VarChar)
                    SqlCmd.Parameters(30).Value = IIf( UpdateRow.PaymentNo is Nothing, DBNull.Value, UpdateRow.PaymentNo)
                    SqlCmd.Parameters.Add("@pPaymentDate",SqlDbType.DateTime)
                    ' PaymentDate at index 31 is the last of the 32 parameters. The transaction
                    ' branch below repeats this exact list, so a column added here has to be added
                    ' there too, at the same index.
                    SqlCmd.Parameters(31).Value = IIf( UpdateRow.PaymentDate is Nothing, DBNull.Value, UpdateRow.PaymentDate)
     

        
                    '----- Execute query update -----
                    SqlDR = SqlCmd.ExecuteReader(Me.CommandBehaviour)

                Else '--- Execute query sebagai transaction -----
                    '----- Buat parameter untuk setiap kolom yang bisa di-update. Value datanya menggunakan data baru
                    '----- (dari UpdateRow), PK menggunakan data lama. 

                    SqlTransObj.SqlCmd.Parameters.Clear 
                
                    ' Parameters.Clear above is needed because SqlTransObj's command is shared
                    ' between statements. Without it, entries left by an earlier statement would
                    ' stay in the collection and the indexes below would point at them. For
                    ' example, after an earlier Update left 32 parameters, Parameters(0) would
                    ' still be that old entry while the new Add went to index 32.
                    SqlTransObj.SqlCmd.Parameters.Add("@pkKodePerjalanan",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(0).Value = pkKodePerjalanan
                    SqlTransObj.SqlCmd.Parameters.Add("@pkNomorBangku",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(1).Value = pkNomorBangku 


                    ' The layout matches the standalone branch: from index 2 on, UpdateRow's
                    ' values are bound with the same Nothing-to-DBNull rule.
                    SqlTransObj.SqlCmd.Parameters.Add("@pKodeTiket",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.KodeTiket
                    SqlTransObj.SqlCmd.Parameters.Add("@ppkKodePerjalanan",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.KodePerjalanan
                    SqlTransObj.SqlCmd.Parameters.Add("@ppkNomorBangku",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(4).Value = UpdateRow.NomorBangku
                    SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenumpang",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(5).Value = IIf( UpdateRow.NamaPenumpang is Nothing, DBNull.Value, UpdateRow.NamaPenumpang)
                    SqlTransObj.SqlCmd.Parameters.Add("@pNoHP",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(6).Value = IIf( UpdateRow.NoHP is Nothing, DBNull.Value, UpdateRow.NoHP)
                    SqlTransObj.SqlCmd.Parameters.Add("@pHarga",SqlDbType.Decimal)
                    SqlTransObj.SqlCmd.Parameters(7).Value = IIf( UpdateRow.Harga is Nothing, DBNull.Value, UpdateRow.Harga)
                    SqlTransObj.SqlCmd.Parameters.Add("@pScanTiket",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(8).Value = IIf( UpdateRow.ScanTiket is Nothing, DBNull.Value, UpdateRow.ScanTiket)
                    SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScan",SqlDbType.DateTime)
                    SqlTransObj.SqlCmd.Parameters(9).Value = IIf( UpdateRow.TanggalScan is Nothing, DBNull.Value, UpdateRow.TanggalScan)
                    SqlTransObj.SqlCmd.Parameters.Add("@pScanTiketBy",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(10).Value = IIf( UpdateRow.ScanTiketBy is Nothing, DBNull.Value, UpdateRow.ScanTiketBy)
                    SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(11).Value = IIf( UpdateRow.KodePickup is Nothing, DBNull.Value, UpdateRow.KodePickup)
                    SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(12).Value = IIf( UpdateRow.KodeDestinasi is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                    SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(13).Value = IIf( UpdateRow.KodeAgen is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                    SqlTransObj.SqlCmd.Parameters.Add("@pScanCheckPoint",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(14).Value = IIf( UpdateRow.ScanCheckPoint is Nothing, DBNull.Value, UpdateRow.ScanCheckPoint)
                    SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScanCP",SqlDbType.DateTime)
                    SqlTransObj.SqlCmd.Parameters(15).Value = IIf( UpdateRow.TanggalScanCP is Nothing, DBNull.Value, UpdateRow.TanggalScanCP)
                    SqlTransObj.SqlCmd.Parameters.Add("@pScanCheckPointBy",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(16).Value = IIf( UpdateRow.ScanCheckPointBy is Nothing, DBNull.Value, UpdateRow.ScanCheckPointBy)
                    SqlTransObj.SqlCmd.Parameters.Add("@pScanKuponMakan",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(17).Value = IIf( UpdateRow.ScanKuponMakan is Nothing, DBNull.Value, UpdateRow.ScanKuponMakan)
                    SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScanKM",SqlDbType.DateTime)
                    SqlTransObj.SqlCmd.Parameters(18).Value = IIf( UpdateRow.TanggalScanKM is Nothing, DBNull.Value, UpdateRow.TanggalScanKM)
                    SqlTransObj.SqlCmd.Parameters.Add("@pScanKuponMakanBy",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(19).Value = IIf( UpdateRow.ScanKuponMakanBy is Nothing, DBNull.Value, UpdateRow.ScanKuponMakanBy)
                    SqlTransObj.SqlCmd.Parameters.Add("@pRefund",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(20).Value = IIf( UpdateRow.Refund is Nothing, DBNull.Value, UpdateRow.Refund)
                    SqlTransObj.SqlCmd.Parameters.Add("@pCB",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(21).Value = IIf( UpdateRow.CB is Nothing, DBNull.Value, UpdateRow.CB)
                    SqlTransObj.SqlCmd.Parameters.Add("@pCO",SqlDbType.DateTime)
                    SqlTransObj.SqlCmd.Parameters(22).Value = IIf( UpdateRow.CO is Nothing, DBNull.Value, UpdateRow.CO)
                    SqlTransObj.SqlCmd.Parameters.Add("@pMB",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(23).Value = IIf( UpdateRow.MB is Nothing, DBNull.Value, UpdateRow.MB)
                    SqlTransObj.SqlCmd.Parameters.Add("@pMO",SqlDbType.DateTime)
                    SqlTransObj.SqlCmd.Parameters(24).Value = IIf( UpdateRow.MO is Nothing, DBNull.Value, UpdateRow.MO)
                    SqlTransObj.SqlCmd.Parameters.Add("@pBookingId",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(25).Value = IIf( UpdateRow.BookingId is Nothing, DBNull.Value, UpdateRow.BookingId)
                    SqlTransObj.SqlCmd.Parameters.Add("@pBookingStatus",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(26).Value = IIf( UpdateRow.BookingStatus is Nothing, DBNull.Value, UpdateRow.BookingStatus)
                    SqlTransObj.SqlCmd.Parameters.Add("@pIdentityNo",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(27).Value = IIf( UpdateRow.IdentityNo is Nothing, DBNull.Value, UpdateRow.IdentityNo)
                    SqlTransObj.SqlCmd.Parameters.Add("@pIdentityType",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(28).Value = IIf( UpdateRow.IdentityType is Nothing, DBNull.Value, UpdateRow.IdentityType)
                    SqlTransObj.SqlCmd.Parameters.Add("@pIdMenuMakanan",SqlDbType.Int)
                    ' As in the standalone branch, CObj lets the Nothing check apply to
                    ' IdMenuMakanan.
                    SqlTransObj.SqlCmd.Parameters(29).Value = IIf( CObj(UpdateRow.IdMenuMakanan) is Nothing, DBNull.Value, UpdateRow.IdMenuMakanan)
                    SqlTransObj.SqlCmd.Parameters.Add("@pPaymentNo",SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(30).Value = IIf( UpdateRow.PaymentNo is Nothing, DBNull.Value, UpdateRow.PaymentNo)
                    SqlTransObj.SqlCmd.Parameters.Add("@pPaymentDate",SqlDbType.DateTime)
                    ' After this last parameter, the reader is opened with ExecuteReader() and no
                    ' Me.CommandBehaviour, unlike the standalone branch.
                    SqlTransObj.SqlCmd.Parameters(31).Value = IIf( UpdateRow.PaymentDate is Nothing, DBNull.Value, UpdateRow.PaymentDate)

        
                    '----- Execute query update -----
                    SqlDR = SqlTransObj.SqlCmd.ExecuteReader()

                End If

                '----- Cek apakah query menghasilkan resultset atau tidak  -----
                Result.IsHasResult = AssignResult(SqlDR)
    

                '---- Close SqlDataReader (yang telah di-retrive di atas) ----
                SqlDR.Close
                ' The reader is closed before the connection is closed, and on the transaction
                ' path before SqlTransObj's command runs another statement, because a
                ' SqlConnection without MARS allows only one open reader.
                SqlDR = Nothing
                ' The key fields take the new key from UpdateRow only after a successful
                ' execution, so a later key-based call on this object targets the row under its
                ' new key. For example, if the seat number changes from "12" to "14",
                ' pkNomorBangku becomes "14"; if the update fails, it stays "12".
                pkKodePerjalanan = UpdateRow.KodePerjalanan
                pkNomorBangku = UpdateRow.NomorBangku

                '----- Update berhasil dilakukan -----
                Result.Result = RESULTTYPE.SUCCESS

            Catch ex As Exception
                ' The reader can still be open if AssignResult or the close threw, so it is closed
                ' here to let the connection be released. The key fields keep their old values on
                ' this path.
                If SqlDR IsNot Nothing Then SqlDR.Close
                '----- Terjadi error pada saat proses Update  -----
                Result.MessageException = ex.Message
                ' The exception is not rethrown, so callers must check Result.Result and read
                ' MessageException for the cause.
                Result.Result = RESULTTYPE.FAILED
            End Try

            '----- Dispose SqlCmd -----
            If SqlTransObj Is Nothing Then
                ' Only the command and connection created in this call are closed and disposed. The
                ' shared command belongs to SqlTransObj and stays in use for later statements.
                SqlCmd.Connection.Close
                SqlCmd.Dispose
            End If

            ' SUCCESS and FAILED outcomes are both stored here, but the early exits for unset keys
            ' return before reaching this line.
            LastExecutionResult = Result

            Update = Result
            Exit function
        End Function
     
      
End Class
