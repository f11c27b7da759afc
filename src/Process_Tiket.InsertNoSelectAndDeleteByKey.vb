' Two methods run parameterized SQL text against SQL Server: one inserts a ticket row from thirty
' arguments, the other deletes rows by trip code and seat number. Each picks one of two modes
' depending on whether SqlTransObj is set. With no transaction object, the method builds, opens,
' and later closes and disposes its own command and connection. With one, it reuses
' SqlTransObj.SqlCmd, clearing that command's parameters first. Both methods hand the reader to
' AssignResult, record success or failure with the exception message in an ExecutionResult, and
' store that result in LastExecutionResult before returning it.
Imports System.Data.SqlClient
Partial Public Class Process_Tiket

    ''' <summary>
    ''' The parameters have no declared type, so each arrives as Object and is passed through to
    ''' SqlClient, which converts it to the declared SqlDbType when the command executes. Only
    ''' Nothing is turned into DBNull; any other value, including zero, is sent as given.
    ''' </summary>
    Public Function InsertNoSelect(ByVal pKodeTiket, ByVal pKodePerjalanan, ByVal pNomorBangku, ByVal pNamaPenumpang, ByVal pNoHP, ByVal pHarga, ByVal pScanTiket, ByVal pTanggalScan, ByVal pScanTiketBy, ByVal pKodePickup, ByVal pKodeDestinasi, ByVal pKodeAgen, ByVal pScanCheckPoint, ByVal pTanggalScanCP, ByVal pScanCheckPointBy, ByVal pScanKuponMakan, ByVal pTanggalScanKM, ByVal pScanKuponMakanBy, ByVal pRefund, ByVal pCB, ByVal pCO, ByVal pMB, ByVal pMO, ByVal pBookingId, ByVal pBookingStatus, ByVal pIdentityNo, ByVal pIdentityType, ByVal pIdMenuMakanan, ByVal pPaymentNo, ByVal pPaymentDate) As ExecutionResult
        Dim LCalledResult As New ExecutionResult

        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing
        ' The mode is decided here and checked again after the Try block. The same test must hold
        ' at all three points, so SqlTransObj must not change during the call.
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            ' Each standalone call gets a fresh connection built from ConnectionString.
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            ' FProcess_TiketI_NS holds the SQL text whose @-parameters are filled below.
            SqlCmd.CommandText = FProcess_TiketI_NS
            ' The connection is opened before the Try block. An error while opening is therefore
            ' thrown to the caller rather than reported as a FAILED result.
            SqlCmd.Connection.Open()
        Else
            ' Only type, timeout and text are set on the shared command. Its connection and
            ' transaction are used as SqlTransObj already holds them.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TiketI_NS
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Parameters are added and then addressed by position. Each index must match the
                ' order of the Add calls, here 0 for @pKodeTiket through 29 for @pPaymentDate. For
                ' example, pHarga = Nothing sends DBNull in slot 5, while pHarga = 150000 sends
                ' that number as Decimal.
                SqlCmd.Parameters.Add("@pKodeTiket", SqlDbType.VarChar) : SqlCmd.Parameters(0).Value = IIf(pKodeTiket Is Nothing, DBNull.Value, pKodeTiket)
                SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar) : SqlCmd.Parameters(1).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                SqlCmd.Parameters.Add("@pNomorBangku", SqlDbType.VarChar) : SqlCmd.Parameters(2).Value = IIf(pNomorBangku Is Nothing, DBNull.Value, pNomorBangku)
                SqlCmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar) : SqlCmd.Parameters(3).Value = IIf(pNamaPenumpang Is Nothing, DBNull.Value, pNamaPenumpang)
                SqlCmd.Parameters.Add("@pNoHP", SqlDbType.VarChar) : SqlCmd.Parameters(4).Value = IIf(pNoHP Is Nothing, DBNull.Value, pNoHP)
                SqlCmd.Parameters.Add("@pHarga", SqlDbType.Decimal) : SqlCmd.Parameters(5).Value = IIf(pHarga Is Nothing, DBNull.Value, pHarga)
                SqlCmd.Parameters.Add("@pScanTiket", SqlDbType.VarChar) : SqlCmd.Parameters(6).Value = IIf(pScanTiket Is Nothing, DBNull.Value, pScanTiket)
                SqlCmd.Parameters.Add("@pTanggalScan", SqlDbType.DateTime) : SqlCmd.Parameters(7).Value = IIf(pTanggalScan Is Nothing, DBNull.Value, pTanggalScan)
                SqlCmd.Parameters.Add("@pScanTiketBy", SqlDbType.VarChar) : SqlCmd.Parameters(8).Value = IIf(pScanTiketBy Is Nothing, DBNull.Value, pScanTiketBy)
                SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar) : SqlCmd.Parameters(9).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar) : SqlCmd.Parameters(10).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar) : SqlCmd.Parameters(11).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlCmd.Parameters.Add("@pScanCheckPoint", SqlDbType.VarChar) : SqlCmd.Parameters(12).Value = IIf(pScanCheckPoint Is Nothing, DBNull.Value, pScanCheckPoint)
                SqlCmd.Parameters.Add("@pTanggalScanCP", SqlDbType.DateTime) : SqlCmd.Parameters(13).Value = IIf(pTanggalScanCP Is Nothing, DBNull.Value, pTanggalScanCP)
                SqlCmd.Parameters.Add("@pScanCheckPointBy", SqlDbType.VarChar) : SqlCmd.Parameters(14).Value = IIf(pScanCheckPointBy Is Nothing, DBNull.Value, pScanCheckPointBy)
                SqlCmd.Parameters.Add("@pScanKuponMakan", SqlDbType.VarChar) : SqlCmd.Parameters(15).Value = IIf(pScanKuponMakan Is Nothing, DBNull.Value, pScanKuponMakan)
                SqlCmd.Parameters.Add("@pTanggalScanKM", SqlDbType.DateTime) : SqlCmd.Parameters(16).Value = IIf(pTanggalScanKM Is Nothing, DBNull.Value, pTanggalScanKM)
                SqlCmd.Parameters.Add("@pScanKuponMakanBy", SqlDbType.VarChar) : SqlCmd.Parameters(17).Value = IIf(pScanKuponMakanBy Is Nothing, DBNull.Value, pScanKuponMakanBy)
                SqlCmd.Parameters.Add("@pRefund", SqlDbType.VarChar) : SqlCmd.Parameters(18).Value = IIf(pRefund Is Nothing, DBNull.Value, pRefund)
                SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar) : SqlCmd.Parameters(19).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime) : SqlCmd.Parameters(20).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar) : SqlCmd.Parameters(21).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime) : SqlCmd.Parameters(22).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlCmd.Parameters.Add("@pBookingId", SqlDbType.VarChar) : SqlCmd.Parameters(23).Value = IIf(pBookingId Is Nothing, DBNull.Value, pBookingId)
                SqlCmd.Parameters.Add("@pBookingStatus", SqlDbType.VarChar) : SqlCmd.Parameters(24).Value = IIf(pBookingStatus Is Nothing, DBNull.Value, pBookingStatus)
                SqlCmd.Parameters.Add("@pIdentityNo", SqlDbType.VarChar) : SqlCmd.Parameters(25).Value = IIf(pIdentityNo Is Nothing, DBNull.Value, pIdentityNo)
                SqlCmd.Parameters.Add("@pIdentityType", SqlDbType.VarChar) : SqlCmd.Parameters(26).Value = IIf(pIdentityType Is Nothing, DBNull.Value, pIdentityType)
                ' @pIdMenuMakanan is the only Int parameter. A value that cannot convert to a
                ' 32-bit integer fails at ExecuteReader and ends up in the Catch block.
                SqlCmd.Parameters.Add("@pIdMenuMakanan", SqlDbType.Int) : SqlCmd.Parameters(27).Value = IIf(pIdMenuMakanan Is Nothing, DBNull.Value, pIdMenuMakanan)
                SqlCmd.Parameters.Add("@pPaymentNo", SqlDbType.VarChar) : SqlCmd.Parameters(28).Value = IIf(pPaymentNo Is Nothing, DBNull.Value, pPaymentNo)
                SqlCmd.Parameters.Add("@pPaymentDate", SqlDbType.DateTime) : SqlCmd.Parameters(29).Value = IIf(pPaymentDate Is Nothing, DBNull.Value, pPaymentDate)


                ' CommandBehaviour is passed only on this standalone path. The transactional path
                ' below opens the reader with default behaviour.
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command keeps parameters from its previous use. Without this Clear,
                ' the Adds below would append after the old ones, so indexes 0 to 29 would point
                ' at stale parameters and duplicate names would reach the server.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTiket", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeTiket Is Nothing, DBNull.Value, pKodeTiket)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNomorBangku", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pNomorBangku Is Nothing, DBNull.Value, pNomorBangku)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pNamaPenumpang Is Nothing, DBNull.Value, pNamaPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoHP", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pNoHP Is Nothing, DBNull.Value, pNoHP)
                SqlTransObj.SqlCmd.Parameters.Add("@pHarga", SqlDbType.Decimal) : SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pHarga Is Nothing, DBNull.Value, pHarga)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanTiket", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pScanTiket Is Nothing, DBNull.Value, pScanTiket)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScan", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pTanggalScan Is Nothing, DBNull.Value, pTanggalScan)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanTiketBy", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pScanTiketBy Is Nothing, DBNull.Value, pScanTiketBy)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanCheckPoint", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pScanCheckPoint Is Nothing, DBNull.Value, pScanCheckPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScanCP", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pTanggalScanCP Is Nothing, DBNull.Value, pTanggalScanCP)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanCheckPointBy", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pScanCheckPointBy Is Nothing, DBNull.Value, pScanCheckPointBy)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanKuponMakan", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pScanKuponMakan Is Nothing, DBNull.Value, pScanKuponMakan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScanKM", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pTanggalScanKM Is Nothing, DBNull.Value, pTanggalScanKM)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanKuponMakanBy", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pScanKuponMakanBy Is Nothing, DBNull.Value, pScanKuponMakanBy)
                SqlTransObj.SqlCmd.Parameters.Add("@pRefund", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(18).Value = IIf(pRefund Is Nothing, DBNull.Value, pRefund)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(19).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(20).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(21).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(22).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pBookingId", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(23).Value = IIf(pBookingId Is Nothing, DBNull.Value, pBookingId)
                SqlTransObj.SqlCmd.Parameters.Add("@pBookingStatus", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(24).Value = IIf(pBookingStatus Is Nothing, DBNull.Value, pBookingStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pIdentityNo", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(25).Value = IIf(pIdentityNo Is Nothing, DBNull.Value, pIdentityNo)
                SqlTransObj.SqlCmd.Parameters.Add("@pIdentityType", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(26).Value = IIf(pIdentityType Is Nothing, DBNull.Value, pIdentityType)
                SqlTransObj.SqlCmd.Parameters.Add("@pIdMenuMakanan", SqlDbType.Int) : SqlTransObj.SqlCmd.Parameters(27).Value = IIf(pIdMenuMakanan Is Nothing, DBNull.Value, pIdMenuMakanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentNo", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(28).Value = IIf(pPaymentNo Is Nothing, DBNull.Value, pPaymentNo)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentDate", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(29).Value = IIf(pPaymentDate Is Nothing, DBNull.Value, pPaymentDate)


                ' Executes within whatever transaction SqlTransObj.SqlCmd carries, so the insert
                ' lasts only if that transaction's owner commits it.
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' IsHasResult takes whatever AssignResult reports after reading the reader; the
            ' success flag is set separately below.
            LCalledResult.IsHasResult = AssignResult(SqlDr)
            ' The reader is closed before the method goes on. A SqlConnection allows only one open
            ' reader by default, so leaving it open would block the next command on the shared
            ' transactional connection. Setting SqlDr to Nothing keeps the Catch block from
            ' closing it again.
            SqlDr.Close() : SqlDr = Nothing

            LCalledResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            ' Reached if execution, AssignResult or the Close above throws. The reader is closed
            ' here only if it was opened and not already released.
            If SqlDr IsNot Nothing Then SqlDr.Close()
            ' Errors are returned in the result rather than rethrown, so callers must check Result
            ' or MessageException.
            LCalledResult.MessageException = ex.Message
            LCalledResult.Result = RESULTTYPE.FAILED
        End Try

        ' Only the command and connection this call created are closed and disposed. The shared
        ' command belongs to the transaction and stays usable.
        If SqlTransObj Is Nothing Then
            ' This runs after both success and failure, because the Catch block swallows every
            ' exception from the Try block.
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        ' The last outcome is also kept on the object, so code that only holds the instance can
        ' check it after the call.
        LastExecutionResult = LCalledResult
        Return LCalledResult
    End Function

    ''' <summary>
    ''' Unlike InsertNoSelect, these String arguments are assigned to their parameters as given,
    ''' with no Nothing-to-DBNull mapping. The row is identified by trip code plus seat number.
    ''' </summary>
    Public Function DeleteByKey(ByVal pKodePerjalanan As String, ByVal pNomorBangku As String) As ExecutionResult
        Dim LCalledResult As New ExecutionResult

        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            ' A standalone call opens its own connection, so the delete commits on its own,
            ' independently of any other work.
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            ' FProcess_TiketD holds the delete SQL text, which expects @pKodePerjalanan and
            ' @pNomorBangku.
            SqlCmd.CommandText = FProcess_TiketD
            ' As in InsertNoSelect, an error while opening escapes the method instead of becoming
            ' a FAILED result.
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TiketD
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Parameter indexes 0 and 1 must follow the order of the Add calls.
                SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar) : SqlCmd.Parameters(0).Value = pKodePerjalanan
                SqlCmd.Parameters.Add("@pNomorBangku", SqlDbType.VarChar) : SqlCmd.Parameters(1).Value = pNomorBangku

                ' The statement runs through ExecuteReader rather than ExecuteNonQuery, so any
                ' rows the SQL returns can be handed to AssignResult.
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clearing is required because the shared command may still hold InsertNoSelect's
                ' thirty parameters. Without it, index 0 would be @pKodeTiket rather than
                ' @pKodePerjalanan.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(0).Value = pKodePerjalanan
                SqlTransObj.SqlCmd.Parameters.Add("@pNomorBangku", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(1).Value = pNomorBangku

                ' The delete joins the caller's transaction and is undone if that transaction
                ' rolls back.
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' The outcome depends on AssignResult's reading of the reader, as in InsertNoSelect.
            LCalledResult.IsHasResult = AssignResult(SqlDr)
            ' Closing here frees the shared connection for the next command in the transaction.
            SqlDr.Close() : SqlDr = Nothing

            LCalledResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            ' If a failure happened before ExecuteReader returned, SqlDr is still Nothing and
            ' nothing is closed.
            If SqlDr IsNot Nothing Then SqlDr.Close()
            LCalledResult.MessageException = ex.Message
            ' The exception text is kept in MessageException and FAILED is returned instead of
            ' throwing.
            LCalledResult.Result = RESULTTYPE.FAILED
        End Try

        ' Only a command and connection created by this call are closed and disposed. The
        ' transaction's command is left to its owner.
        If SqlTransObj Is Nothing Then
            ' Runs on both success and failure and releases the connection created by this call.
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        ' Overwrites whatever LastExecutionResult held from any earlier call on this instance.
        LastExecutionResult = LCalledResult
        Return LCalledResult
    End Function


End Class
