Imports System.Data.SqlClient

Partial Public Class Process_Tiket

#Region "Constructor"
#End Region

#Region "SQLCommand"

#End Region

#Region "Update"

#Region "NoSelect"


		''' <summary>
		''' Saves UpdateRow to the ticket row addressed by pkKodePerjalanan and pkNomorBangku using
		''' the FProcess_TiketU_NS statement, and follows the same steps, parameter order and error
		''' handling as Update. It returns its outcome in an ExecutionResult and also stores that
		''' result in LastExecutionResult. The two modes are chosen by whether SqlTransObj is set:
		''' standalone uses its own connection, and transactional reuses the shared command.
		''' </summary>
		Public Function UpdateNoSelect() As ExecutionResult
			' When either key is empty or Nothing, a default ExecutionResult is returned before
			' any command is built or opened. In that case LastExecutionResult keeps whatever an
			' earlier call put there.
			If pkKodePerjalanan = Nothing Then Return New ExecutionResult
			If pkNomorBangku = Nothing Then Return New ExecutionResult

			Dim res As New ExecutionResult
			Dim cmd As SqlCommand = Nothing
			Dim rd As SqlDataReader = Nothing

			' This test is repeated before execution and again at cleanup, so SqlTransObj must not
			' change between those points. Changing it would leave cmd as Nothing on one path or
			' dispose a command this call does not own.
			If SqlTransObj Is Nothing Then
				cmd = New SqlCommand
				cmd.Connection = New SqlConnection(ConnectionString)
				cmd.CommandType = Data.CommandType.Text
				cmd.CommandTimeout = Common.CommandTimeout
				cmd.CommandText = FProcess_TiketU_NS
				' Open runs outside the Try, so a connection failure throws to the caller. It is
				' not turned into a FAILED result.
				cmd.Connection.Open()
			Else
				SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
				SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
				SqlTransObj.SqlCmd.CommandText = FProcess_TiketU_NS
			End If

			Try
				If SqlTransObj Is Nothing Then

					' The stored row is fetched by key before the parameters are built, and only
					' in standalone mode. The transactional branch skips this read.
					GetDataByKey(pkKodePerjalanan, pkNomorBangku)

					' Each line adds a parameter and then sets its value by index. The index on
					' every line must equal the number of parameters added before it, so inserting
					' a column means renumbering all later lines in both branches.
					cmd.Parameters.Add("@pkKodePerjalanan", SqlDbType.VarChar) : cmd.Parameters(0).Value = pkKodePerjalanan
					cmd.Parameters.Add("@pkNomorBangku", SqlDbType.VarChar) : cmd.Parameters(1).Value = pkNomorBangku
					cmd.Parameters.Add("@pKodeTiket", SqlDbType.VarChar) : cmd.Parameters(2).Value = UpdateRow.KodeTiket
					' Parameters 3 and 4 carry the new key from UpdateRow, while 0 and 1 carry the
					' current key. Passing different values moves the row to a new key in the same
					' statement.
					cmd.Parameters.Add("@ppkKodePerjalanan", SqlDbType.VarChar) : cmd.Parameters(3).Value = UpdateRow.KodePerjalanan
					cmd.Parameters.Add("@ppkNomorBangku", SqlDbType.VarChar) : cmd.Parameters(4).Value = UpdateRow.NomorBangku
					cmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar) : cmd.Parameters(5).Value = IIf(UpdateRow.NamaPenumpang Is Nothing, DBNull.Value, UpdateRow.NamaPenumpang)
					cmd.Parameters.Add("@pNoHP", SqlDbType.VarChar) : cmd.Parameters(6).Value = IIf(UpdateRow.NoHP Is Nothing, DBNull.Value, UpdateRow.NoHP)
					cmd.Parameters.Add("@pHarga", SqlDbType.Decimal) : cmd.Parameters(7).Value = IIf(UpdateRow.Harga Is Nothing, DBNull.Value, UpdateRow.Harga)
					cmd.Parameters.Add("@pScanTiket", SqlDbType.VarChar) : cmd.Parameters(8).Value = IIf(UpdateRow.ScanTiket Is Nothing, DBNull.Value, UpdateRow.ScanTiket)
					cmd.Parameters.Add("@pTanggalScan", SqlDbType.DateTime) : cmd.Parameters(9).Value = IIf(UpdateRow.TanggalScan Is Nothing, DBNull.Value, UpdateRow.TanggalScan)
					cmd.Parameters.Add("@pScanTiketBy", SqlDbType.VarChar) : cmd.Parameters(10).Value = IIf(UpdateRow.ScanTiketBy Is Nothing, DBNull.Value, UpdateRow.ScanTiketBy)
					cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar) : cmd.Parameters(11).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
					cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar) : cmd.Parameters(12).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
					cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar) : cmd.Parameters(13).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
					cmd.Parameters.Add("@pScanCheckPoint", SqlDbType.VarChar) : cmd.Parameters(14).Value = IIf(UpdateRow.ScanCheckPoint Is Nothing, DBNull.Value, UpdateRow.ScanCheckPoint)
					cmd.Parameters.Add("@pTanggalScanCP", SqlDbType.DateTime) : cmd.Parameters(15).Value = IIf(UpdateRow.TanggalScanCP Is Nothing, DBNull.Value, UpdateRow.TanggalScanCP)
					cmd.Parameters.Add("@pScanCheckPointBy", SqlDbType.VarChar) : cmd.Parameters(16).Value = IIf(UpdateRow.ScanCheckPointBy Is Nothing, DBNull.Value, UpdateRow.ScanCheckPointBy)
					cmd.Parameters.Add("@pScanKuponMakan", SqlDbType.VarChar) : cmd.Parameters(17).Value = IIf(UpdateRow.ScanKuponMakan Is Nothing, DBNull.Value, UpdateRow.ScanKuponMakan)
					cmd.Parameters.Add("@pTanggalScanKM", SqlDbType.DateTime) : cmd.Parameters(18).Value = IIf(UpdateRow.TanggalScanKM Is Nothing, DBNull.Value, UpdateRow.TanggalScanKM)
					cmd.Parameters.Add("@pScanKuponMakanBy", SqlDbType.VarChar) : cmd.Parameters(19).Value = IIf(UpdateRow.ScanKuponMakanBy Is Nothing, DBNull.Value, UpdateRow.ScanKuponMakanBy)
					cmd.Parameters.Add("@pRefund", SqlDbType.VarChar) : cmd.Parameters(20).Value = IIf(UpdateRow.Refund Is Nothing, DBNull.Value, UpdateRow.Refund)
					cmd.Parameters.Add("@pCB", SqlDbType.VarChar) : cmd.Parameters(21).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
					cmd.Parameters.Add("@pCO", SqlDbType.DateTime) : cmd.Parameters(22).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
					cmd.Parameters.Add("@pMB", SqlDbType.VarChar) : cmd.Parameters(23).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
					cmd.Parameters.Add("@pMO", SqlDbType.DateTime) : cmd.Parameters(24).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
					cmd.Parameters.Add("@pBookingId", SqlDbType.VarChar) : cmd.Parameters(25).Value = IIf(UpdateRow.BookingId Is Nothing, DBNull.Value, UpdateRow.BookingId)
					cmd.Parameters.Add("@pBookingStatus", SqlDbType.VarChar) : cmd.Parameters(26).Value = IIf(UpdateRow.BookingStatus Is Nothing, DBNull.Value, UpdateRow.BookingStatus)
					cmd.Parameters.Add("@pIdentityNo", SqlDbType.VarChar) : cmd.Parameters(27).Value = IIf(UpdateRow.IdentityNo Is Nothing, DBNull.Value, UpdateRow.IdentityNo)
					cmd.Parameters.Add("@pIdentityType", SqlDbType.VarChar) : cmd.Parameters(28).Value = IIf(UpdateRow.IdentityType Is Nothing, DBNull.Value, UpdateRow.IdentityType)
					' IdMenuMakanan is boxed with CObj before the Is Nothing test. If the property
					' holds no value, the boxed result is Nothing and DBNull is sent.
					cmd.Parameters.Add("@pIdMenuMakanan", SqlDbType.Int) : cmd.Parameters(29).Value = IIf(CObj(UpdateRow.IdMenuMakanan) Is Nothing, DBNull.Value, UpdateRow.IdMenuMakanan)
					cmd.Parameters.Add("@pPaymentNo", SqlDbType.VarChar) : cmd.Parameters(30).Value = IIf(UpdateRow.PaymentNo Is Nothing, DBNull.Value, UpdateRow.PaymentNo)
					cmd.Parameters.Add("@pPaymentDate", SqlDbType.DateTime) : cmd.Parameters(31).Value = IIf(UpdateRow.PaymentDate Is Nothing, DBNull.Value, UpdateRow.PaymentDate)

					' Only the standalone reader is opened with CommandBehaviour. The shared
					' command below uses the default behaviour.
					rd = cmd.ExecuteReader(CommandBehaviour)

				Else

					' Parameters left on the shared command by an earlier statement in the
					' transaction are removed here. Without this, the index-based assignments
					' below would land on stale entries.
					SqlTransObj.SqlCmd.Parameters.Clear()

					SqlTransObj.SqlCmd.Parameters.Add("@pkKodePerjalanan", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(0).Value = pkKodePerjalanan
					SqlTransObj.SqlCmd.Parameters.Add("@pkNomorBangku", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(1).Value = pkNomorBangku
					SqlTransObj.SqlCmd.Parameters.Add("@pKodeTiket", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.KodeTiket
					SqlTransObj.SqlCmd.Parameters.Add("@ppkKodePerjalanan", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.KodePerjalanan
					SqlTransObj.SqlCmd.Parameters.Add("@ppkNomorBangku", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(4).Value = UpdateRow.NomorBangku
					SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.NamaPenumpang Is Nothing, DBNull.Value, UpdateRow.NamaPenumpang)
					SqlTransObj.SqlCmd.Parameters.Add("@pNoHP", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.NoHP Is Nothing, DBNull.Value, UpdateRow.NoHP)
					SqlTransObj.SqlCmd.Parameters.Add("@pHarga", SqlDbType.Decimal) : SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.Harga Is Nothing, DBNull.Value, UpdateRow.Harga)
					SqlTransObj.SqlCmd.Parameters.Add("@pScanTiket", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.ScanTiket Is Nothing, DBNull.Value, UpdateRow.ScanTiket)
					SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScan", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.TanggalScan Is Nothing, DBNull.Value, UpdateRow.TanggalScan)
					SqlTransObj.SqlCmd.Parameters.Add("@pScanTiketBy", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.ScanTiketBy Is Nothing, DBNull.Value, UpdateRow.ScanTiketBy)
					SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
					SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
					SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
					SqlTransObj.SqlCmd.Parameters.Add("@pScanCheckPoint", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.ScanCheckPoint Is Nothing, DBNull.Value, UpdateRow.ScanCheckPoint)
					SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScanCP", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(15).Value = IIf(UpdateRow.TanggalScanCP Is Nothing, DBNull.Value, UpdateRow.TanggalScanCP)
					SqlTransObj.SqlCmd.Parameters.Add("@pScanCheckPointBy", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(16).Value = IIf(UpdateRow.ScanCheckPointBy Is Nothing, DBNull.Value, UpdateRow.ScanCheckPointBy)
					SqlTransObj.SqlCmd.Parameters.Add("@pScanKuponMakan", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(17).Value = IIf(UpdateRow.ScanKuponMakan Is Nothing, DBNull.Value, UpdateRow.ScanKuponMakan)
					SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScanKM", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(18).Value = IIf(UpdateRow.TanggalScanKM Is Nothing, DBNull.Value, UpdateRow.TanggalScanKM)
					SqlTransObj.SqlCmd.Parameters.Add("@pScanKuponMakanBy", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(19).Value = IIf(UpdateRow.ScanKuponMakanBy Is Nothing, DBNull.Value, UpdateRow.ScanKuponMakanBy)
					SqlTransObj.SqlCmd.Parameters.Add("@pRefund", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(20).Value = IIf(UpdateRow.Refund Is Nothing, DBNull.Value, UpdateRow.Refund)
					SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(21).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
					SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(22).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
					SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(23).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
					SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(24).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
					SqlTransObj.SqlCmd.Parameters.Add("@pBookingId", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(25).Value = IIf(UpdateRow.BookingId Is Nothing, DBNull.Value, UpdateRow.BookingId)
					SqlTransObj.SqlCmd.Parameters.Add("@pBookingStatus", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(26).Value = IIf(UpdateRow.BookingStatus Is Nothing, DBNull.Value, UpdateRow.BookingStatus)
					SqlTransObj.SqlCmd.Parameters.Add("@pIdentityNo", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(27).Value = IIf(UpdateRow.IdentityNo Is Nothing, DBNull.Value, UpdateRow.IdentityNo)
					SqlTransObj.SqlCmd.Parameters.Add("@pIdentityType", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(28).Value = IIf(UpdateRow.IdentityType Is Nothing, DBNull.Value, UpdateRow.IdentityType)
					SqlTransObj.SqlCmd.Parameters.Add("@pIdMenuMakanan", SqlDbType.Int) : SqlTransObj.SqlCmd.Parameters(29).Value = IIf(CObj(UpdateRow.IdMenuMakanan) Is Nothing, DBNull.Value, UpdateRow.IdMenuMakanan)
					SqlTransObj.SqlCmd.Parameters.Add("@pPaymentNo", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(30).Value = IIf(UpdateRow.PaymentNo Is Nothing, DBNull.Value, UpdateRow.PaymentNo)
					SqlTransObj.SqlCmd.Parameters.Add("@pPaymentDate", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(31).Value = IIf(UpdateRow.PaymentDate Is Nothing, DBNull.Value, UpdateRow.PaymentDate)

					rd = SqlTransObj.SqlCmd.ExecuteReader

				End If

				' AssignResult reads from the open reader to set IsHasResult, so it must run
				' before the reader is closed on the next line.
				res.IsHasResult = AssignResult(rd)

				rd.Close()
				rd = Nothing
				' The key fields are replaced only after the statement succeeds, so this object
				' then points at the row under its new key. For example, keys "A"/"1" with
				' UpdateRow giving "A"/"2" leave pk at "A"/"2". A failure keeps the old key.
				pkKodePerjalanan = UpdateRow.KodePerjalanan
				pkNomorBangku = UpdateRow.NomorBangku

				res.Result = RESULTTYPE.SUCCESS
			Catch ex As Exception
				' The reader is closed on failure too, which keeps the shared transaction
				' connection usable for a later statement.
				If rd IsNot Nothing Then rd.Close()
				res.MessageException = ex.Message
				res.Result = RESULTTYPE.FAILED
			End Try

			' Only the command and connection created by this call are released. The shared
			' command stays open for the rest of the transaction.
			If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()

			LastExecutionResult = res
			Return res
		End Function

#End Region


#Region "Filter"


		''' <summary>
		''' Runs an update built from caller-supplied SQL fragments instead of key parameters, in
		''' standalone or transactional mode chosen by SqlTransObj. There is no key check, and
		''' pkKodePerjalanan and pkNomorBangku are neither read nor changed.
		''' </summary>
		Public Function UpdateFilter(Filter As String, SetValues As String) As ExecutionResult
			Dim res As New ExecutionResult
			Dim cmd As SqlCommand = Nothing
			Dim rd As SqlDataReader = Nothing

			If SqlTransObj Is Nothing Then
				cmd = New SqlCommand
				cmd.Connection = New SqlConnection(ConnectionString)
				cmd.CommandType = Data.CommandType.Text
				cmd.CommandTimeout = Common.CommandTimeout
				' String.Format puts Filter into placeholder {0} and SetValues into {1} of
				' FProcess_TiketUF. Both are inserted as SQL text with no parameters, so each must
				' already be valid SQL for its position, with string literals quoted by the
				' caller.
				cmd.CommandText = String.Format(FProcess_TiketUF, Filter, SetValues)
				cmd.Connection.Open()
			Else
				SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
				SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
				' The same formatted text replaces the shared command's text. An exception from
				' String.Format here or in the standalone branch happens before the Try and
				' reaches the caller.
				SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_TiketUF, Filter, SetValues)
			End If

			Try
				If SqlTransObj Is Nothing Then

					' The standalone command never receives parameters, so it runs exactly the
					' formatted text.
					rd = cmd.ExecuteReader(CommandBehaviour)

				Else

					' The shared command is cleared even though this statement uses none of its
					' parameters. Any left over from earlier statements would otherwise still be
					' sent with the formatted SQL.
					SqlTransObj.SqlCmd.Parameters.Clear()

					rd = SqlTransObj.SqlCmd.ExecuteReader

				End If


				' IsHasResult is taken from the reader while it is still open, the same way as in
				' the key-based updates.
				res.IsHasResult = AssignResult(rd)

				rd.Close()
				rd = Nothing

				' SUCCESS means only that the statement ran without an exception. Neither method
				' checks how many rows were changed, so zero matching rows still counts as
				' success.
				res.Result = RESULTTYPE.SUCCESS
			Catch ex As Exception
				' A reader opened before the failure is closed so the connection can take another
				' command.
				If rd IsNot Nothing Then rd.Close()
				res.MessageException = ex.Message
				res.Result = RESULTTYPE.FAILED
			End Try

			' Cleanup mirrors UpdateNoSelect: only a connection created here is closed and
			' disposed.
			If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()

			' Every call that gets past the open step records its result, so LastExecutionResult
			' reflects this filter update even when it failed.
			LastExecutionResult = res
			Return res
		End Function

#End Region

#End Region

End Class
