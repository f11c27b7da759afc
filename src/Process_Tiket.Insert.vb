Option Strict On
Imports System.Data.SqlClient

Partial Public Class Process_Tiket

    ''' <summary>
    ''' Binds all thirty arguments as parameters and runs FProcess_TiketI, on its own connection or
    ''' inside SqlTransObj. Any argument may be Nothing and is then sent as NULL. Errors raised
    ''' while binding, executing or reading are returned in the result instead of thrown.
    ''' </summary>
    Public Function Insert(ByVal pKodeTiket As Object, ByVal pKodePerjalanan As Object, ByVal pNomorBangku As Object, _
        ByVal pNamaPenumpang As Object, ByVal pNoHP As Object, ByVal pHarga As Object, ByVal pScanTiket As Object, _
        ByVal pTanggalScan As Object, ByVal pScanTiketBy As Object, ByVal pKodePickup As Object, _
        ByVal pKodeDestinasi As Object, ByVal pKodeAgen As Object, _
        ByVal pScanCheckPoint As Object, ByVal pTanggalScanCP As Object,
        ByVal pScanCheckPointBy As Object, ByVal pScanKuponMakan As Object, _
        ByVal pTanggalScanKM As Object, ByVal pScanKuponMakanBy As Object, _
        ByVal pRefund As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object, _
        ByVal pBookingId As Object, ByVal pBookingStatus As Object, _
        ByVal pIdentityNo As Object, ByVal pIdentityType As Object, _
        ByVal pIdMenuMakanan As Object, _
        ByVal pPaymentNo As Object, ByVal pPaymentDate As Object) As ExecutionResult

		' ExecResult is given a Result on every path that enters the Try, either SUCCESS or
		' FAILED, before it is returned.
		Dim ExecResult As New ExecutionResult
		' Both locals start as Nothing. SqlCommandObj stays Nothing in transaction mode, which is
		' why the cleanup below checks SqlTransObj rather than the command.
		Dim SqlCommandObj As SqlClient.SqlCommand = Nothing
		Dim SqlDataReaderObj As SqlClient.SqlDataReader = Nothing

        ' SqlTransObj decides the mode for the whole call. When it is set, this method opens,
        ' closes and disposes nothing and only reconfigures the shared SqlCmd.
        If SqlTransObj Is Nothing Then

            SqlCommandObj = New SqlClient.SqlCommand()
            ' Standalone mode creates a new connection for each Insert call, and it is opened
            ' before any parameter is bound.
            SqlCommandObj.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCommandObj.CommandType = CommandType.Text
            ' CommandTimeout is in seconds. A statement that runs longer raises inside the Try and
            ' is returned as FAILED.
            SqlCommandObj.CommandTimeout = Common.CommandTimeout
            ' Every parameter that FProcess_TiketI refers to must be among the names added below.
            ' If one is missing, execution fails and is returned as FAILED.
            SqlCommandObj.CommandText = FProcess_TiketI
            ' This line is outside the Try, so a failure to open the connection is thrown to the
            ' caller instead of being returned as a FAILED result.
            SqlCommandObj.Connection.Open()
        Else
            ' These settings overwrite whatever the previous statement left on the shared command.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TiketI

        End If

        ' AssignResult below clears Rows even for this insert, so rows loaded by an earlier
        ' GetData call are gone afterwards. IsHasResult is True only if FProcess_TiketI itself
        ' returns rows.
        Try
            If SqlTransObj Is Nothing Then
                ' Each index used with Parameters must match the order of the Add calls. Inserting
                ' or removing a parameter means renumbering every index after it, in both
                ' branches.
                SqlCommandObj.Parameters.Add("@pKodeTiket", SqlDbType.VarChar)
                ' A Value of Nothing makes the command treat the parameter as not supplied.
                ' DBNull.Value sends SQL NULL instead. Only Nothing is mapped this way, so an
                ' empty string is still sent as an empty string.
                SqlCommandObj.Parameters(0).Value = IIf(pKodeTiket Is Nothing, DBNull.Value, pKodeTiket)
                ' KodePerjalanan and NomorBangku form the pair that GetDataByKey and BeginUpdate
                ' look up. Insert does not call IsKeyAvailable, so a duplicate pair is refused
                ' only if FProcess_TiketI or the table refuses it, and that comes back as FAILED.
                SqlCommandObj.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlCommandObj.Parameters(1).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                SqlCommandObj.Parameters.Add("@pNomorBangku", SqlDbType.VarChar)
                SqlCommandObj.Parameters(2).Value = IIf(pNomorBangku Is Nothing, DBNull.Value, pNomorBangku)
                SqlCommandObj.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar)
                SqlCommandObj.Parameters(3).Value = IIf(pNamaPenumpang Is Nothing, DBNull.Value, pNamaPenumpang)
                SqlCommandObj.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                SqlCommandObj.Parameters(4).Value = IIf(pNoHP Is Nothing, DBNull.Value, pNoHP)
                ' Harga is sent as Decimal with no precision or scale set, so both are inferred
                ' from the value. AssignResult and BeginUpdate read the column back with CDbl.
                SqlCommandObj.Parameters.Add("@pHarga", SqlDbType.Decimal)
                SqlCommandObj.Parameters(5).Value = IIf(pHarga Is Nothing, DBNull.Value, pHarga)
                SqlCommandObj.Parameters.Add("@pScanTiket", SqlDbType.VarChar)
                SqlCommandObj.Parameters(6).Value = IIf(pScanTiket Is Nothing, DBNull.Value, pScanTiket)
                ' SqlDbType.DateTime accepts a narrower range than .NET DateTime. A value such as
                ' DateTime.MinValue fails when the command runs and is returned as FAILED rather
                ' than thrown.
                SqlCommandObj.Parameters.Add("@pTanggalScan", SqlDbType.DateTime)
                SqlCommandObj.Parameters(7).Value = IIf(pTanggalScan Is Nothing, DBNull.Value, pTanggalScan)
                SqlCommandObj.Parameters.Add("@pScanTiketBy", SqlDbType.VarChar)
                SqlCommandObj.Parameters(8).Value = IIf(pScanTiketBy Is Nothing, DBNull.Value, pScanTiketBy)
                SqlCommandObj.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlCommandObj.Parameters(9).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                SqlCommandObj.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlCommandObj.Parameters(10).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                SqlCommandObj.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlCommandObj.Parameters(11).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlCommandObj.Parameters.Add("@pScanCheckPoint", SqlDbType.VarChar)
                SqlCommandObj.Parameters(12).Value = IIf(pScanCheckPoint Is Nothing, DBNull.Value, pScanCheckPoint)
                SqlCommandObj.Parameters.Add("@pTanggalScanCP", SqlDbType.DateTime)
                SqlCommandObj.Parameters(13).Value = IIf(pTanggalScanCP Is Nothing, DBNull.Value, pTanggalScanCP)
                SqlCommandObj.Parameters.Add("@pScanCheckPointBy", SqlDbType.VarChar)
                SqlCommandObj.Parameters(14).Value = IIf(pScanCheckPointBy Is Nothing, DBNull.Value, pScanCheckPointBy)
                SqlCommandObj.Parameters.Add("@pScanKuponMakan", SqlDbType.VarChar)
                SqlCommandObj.Parameters(15).Value = IIf(pScanKuponMakan Is Nothing, DBNull.Value, pScanKuponMakan)
                SqlCommandObj.Parameters.Add("@pTanggalScanKM", SqlDbType.DateTime)
                SqlCommandObj.Parameters(16).Value = IIf(pTanggalScanKM Is Nothing, DBNull.Value, pTanggalScanKM)
                SqlCommandObj.Parameters.Add("@pScanKuponMakanBy", SqlDbType.VarChar)
                SqlCommandObj.Parameters(17).Value = IIf(pScanKuponMakanBy Is Nothing, DBNull.Value, pScanKuponMakanBy)
                SqlCommandObj.Parameters.Add("@pRefund", SqlDbType.VarChar)
                SqlCommandObj.Parameters(18).Value = IIf(pRefund Is Nothing, DBNull.Value, pRefund)
                SqlCommandObj.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlCommandObj.Parameters(19).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                ' @pCO and @pMO are typed DateTime and @pCB and @pMB VarChar. This matches the
                ' DateTime? casts BeginUpdate applies to columns 20 and 22.
                SqlCommandObj.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlCommandObj.Parameters(20).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlCommandObj.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlCommandObj.Parameters(21).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlCommandObj.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlCommandObj.Parameters(22).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlCommandObj.Parameters.Add("@pBookingId", SqlDbType.VarChar)
                SqlCommandObj.Parameters(23).Value = IIf(pBookingId Is Nothing, DBNull.Value, pBookingId)
                SqlCommandObj.Parameters.Add("@pBookingStatus", SqlDbType.VarChar)
                SqlCommandObj.Parameters(24).Value = IIf(pBookingStatus Is Nothing, DBNull.Value, pBookingStatus)
                SqlCommandObj.Parameters.Add("@pIdentityNo", SqlDbType.VarChar)
                SqlCommandObj.Parameters(25).Value = IIf(pIdentityNo Is Nothing, DBNull.Value, pIdentityNo)
                SqlCommandObj.Parameters.Add("@pIdentityType", SqlDbType.VarChar)
                SqlCommandObj.Parameters(26).Value = IIf(pIdentityType Is Nothing, DBNull.Value, pIdentityType)
                ' The value must convert to Int32 when the command runs, or the call returns
                ' FAILED. Nothing is stored as NULL, but AssignResult reads a NULL here back as 0.
                SqlCommandObj.Parameters.Add("@pIdMenuMakanan", SqlDbType.Int)
                SqlCommandObj.Parameters(27).Value = IIf(pIdMenuMakanan Is Nothing, DBNull.Value, pIdMenuMakanan)
                SqlCommandObj.Parameters.Add("@pPaymentNo", SqlDbType.VarChar)
                SqlCommandObj.Parameters(28).Value = IIf(pPaymentNo Is Nothing, DBNull.Value, pPaymentNo)
                SqlCommandObj.Parameters.Add("@pPaymentDate", SqlDbType.DateTime)
                SqlCommandObj.Parameters(29).Value = IIf(pPaymentDate Is Nothing, DBNull.Value, pPaymentDate)

                ' CommandBehaviour applies only on this standalone path. If it includes
                ' CloseConnection, closing the reader also closes the connection opened above.
                SqlDataReaderObj = SqlCommandObj.ExecuteReader(CommandBehaviour)
            Else
                ' The shared transaction command may still hold the previous call's parameters.
                ' Clearing them keeps the indexes 0 to 29 below pointing at the parameters added
                ' here, and avoids adding the same names twice.
                SqlTransObj.SqlCmd.Parameters.Clear()
                ' This branch sends the same thirty names, types and order as the standalone
                ' branch. A change made in one branch must be repeated in the other, or the two
                ' modes will send different parameter sets.
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTiket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeTiket Is Nothing, DBNull.Value, pKodeTiket)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNomorBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pNomorBangku Is Nothing, DBNull.Value, pNomorBangku)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pNamaPenumpang Is Nothing, DBNull.Value, pNamaPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pNoHP Is Nothing, DBNull.Value, pNoHP)
                ' Decimal typing is the same as in the standalone branch, with precision and scale
                ' inferred from pHarga.
                SqlTransObj.SqlCmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pHarga Is Nothing, DBNull.Value, pHarga)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanTiket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pScanTiket Is Nothing, DBNull.Value, pScanTiket)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pTanggalScan Is Nothing, DBNull.Value, pTanggalScan)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanTiketBy", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pScanTiketBy Is Nothing, DBNull.Value, pScanTiketBy)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanCheckPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pScanCheckPoint Is Nothing, DBNull.Value, pScanCheckPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScanCP", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pTanggalScanCP Is Nothing, DBNull.Value, pTanggalScanCP)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanCheckPointBy", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pScanCheckPointBy Is Nothing, DBNull.Value, pScanCheckPointBy)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanKuponMakan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pScanKuponMakan Is Nothing, DBNull.Value, pScanKuponMakan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScanKM", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pTanggalScanKM Is Nothing, DBNull.Value, pTanggalScanKM)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanKuponMakanBy", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pScanKuponMakanBy Is Nothing, DBNull.Value, pScanKuponMakanBy)
                SqlTransObj.SqlCmd.Parameters.Add("@pRefund", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(pRefund Is Nothing, DBNull.Value, pRefund)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(20).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(21).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(22).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pBookingId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(23).Value = IIf(pBookingId Is Nothing, DBNull.Value, pBookingId)
                SqlTransObj.SqlCmd.Parameters.Add("@pBookingStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(24).Value = IIf(pBookingStatus Is Nothing, DBNull.Value, pBookingStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pIdentityNo", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(25).Value = IIf(pIdentityNo Is Nothing, DBNull.Value, pIdentityNo)
                SqlTransObj.SqlCmd.Parameters.Add("@pIdentityType", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(26).Value = IIf(pIdentityType Is Nothing, DBNull.Value, pIdentityType)
                ' As in the standalone branch, pIdMenuMakanan must convert to Int32 when the
                ' statement executes.
                SqlTransObj.SqlCmd.Parameters.Add("@pIdMenuMakanan", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(27).Value = IIf(pIdMenuMakanan Is Nothing, DBNull.Value, pIdMenuMakanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentNo", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(28).Value = IIf(pPaymentNo Is Nothing, DBNull.Value, pPaymentNo)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentDate", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(29).Value = IIf(pPaymentDate Is Nothing, DBNull.Value, pPaymentDate)

                ' No CommandBehaviour is passed here, so the transaction's connection stays open
                ' for the commands that follow.
                SqlDataReaderObj = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' The reader has to be consumed before it is closed on the next line.
            ExecResult.IsHasResult = AssignResult(SqlDataReaderObj)
            ' On a shared connection only one reader can be open at a time unless multiple active
            ' result sets are enabled, so this Close lets the transaction's next command run.
            SqlDataReaderObj.Close()
            ' Setting the variable to Nothing tells the Catch block that the reader is already
            ' closed.
            SqlDataReaderObj = Nothing
            ' SUCCESS is set only after the reader has been read and closed without an exception.
            ExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            ' If AssignResult fails partway, for example on a DBNull in one of the first three
            ' columns, the reader is still open here. Closing it frees the connection.
            If SqlDataReaderObj IsNot Nothing Then SqlDataReaderObj.Close()
            ' Only the message is kept; the exception's type and stack trace are not passed on.
            ExecResult.MessageException = ex.Message
            ' After such a failure, Rows may hold the rows AssignResult added before the
            ' exception, because it cleared the list first.
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        ' Only the command and connection created by this call are closed and disposed. The
        ' transaction's command belongs to SqlTransObj and is reused by later calls.
        If SqlTransObj Is Nothing Then
            ' If CommandBehaviour already closed the connection together with the reader, calling
            ' Close again has no effect.
            SqlCommandObj.Connection.Close()
            SqlCommandObj.Dispose()
        End If

        ' This is updated on both success and failure, so it always reflects the most recent call.
        LastExecutionResult = ExecResult
        ' The returned object is the one just stored in LastExecutionResult.
        Return ExecResult
    End Function

End Class
