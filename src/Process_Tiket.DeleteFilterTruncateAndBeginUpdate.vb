Imports System.Data.SqlClient

Partial Public Class Process_Tiket
		
		''' <summary>
		''' Runs FProcess_TiketDF with Filter placed at its {0} by String.Format, so Filter becomes
		''' part of the SQL text itself and is not bound as a parameter; any quoting it needs must
		''' already be in the string. The reader goes to AssignResult, which replaces Rows. Result
		''' is SUCCESS whether or not rows come back, and only IsHasResult tells them apart.
		''' </summary>
		Public Function DeleteFilter(Filter as String) As ExecutionResult
			Dim hasil As ExecutionResult = new ExecutionResult()
			Dim cmd As SqlCommand = Nothing
			Dim dataReader As SqlDataReader = Nothing
			
			' Standalone mode opens a new connection for each call. The Open is outside the Try,
			' so a connection failure is thrown to the caller and no result is recorded.
			If SqlTransObj Is Nothing Then
				cmd = new SqlCommand()
				cmd.Connection = New SqlConnection(ConnectionString)
				cmd.CommandType = CommandType.Text
				cmd.CommandTimeout = RensaTix.Common.CommandTimeout
				cmd.CommandText = String.Format(FProcess_TiketDF,Filter)
				cmd.Connection.Open()	
			Else
				' Transaction mode reuses the shared command and overwrites the type, timeout and
				' text left by the previous statement.
				SqlTransObj.SqlCmd.CommandType = CommandType.Text
				SqlTransObj.SqlCmd.CommandTimeout = RensaTix.Common.CommandTimeout
				SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_TiketDF,Filter)
			End If
			
			
			Try
				If SqlTransObj  Is Nothing Then
					' CommandBehaviour is applied only to the command this method created.
					dataReader =  cmd.ExecuteReader(CommandBehaviour)
				Else
					' The shared command may still carry parameters from an earlier call, such as
					' the key pair bound by BeginUpdate. Clearing them keeps those values from
					' being sent with this statement.
					SqlTransObj.SqlCmd.Parameters.Clear()
					dataReader =  SqlTransObj.SqlCmd.ExecuteReader()
				End If 
				' AssignResult clears Rows before reading, so the earlier contents of Rows are
				' lost even when the statement returns nothing.
				hasil.IsHasResult = AssignResult(dataReader)
				dataReader.Close() 
				dataReader =  Nothing
				hasil.Result = RESULTTYPE.SUCCESS
				
			Catch ex As Exception
				' A reader left open after a failure would block the next command on the shared
				' transaction connection, so it is closed here.
				If dataReader IsNot Nothing Then dataReader.Close()
				hasil.MessageException = ex.Message
				hasil.Result = RESULTTYPE.FAILED
			End Try
			' Only the command and connection this call created are closed. The transaction's
			' command and connection stay open.
			If SqlTransObj  Is Nothing Then
				cmd.Connection.Close()
				cmd.Dispose()
			End IF
			LastExecutionResult = hasil
			Return hasil
		End Function
		
		''' <summary>
		''' Follows the same flow as DeleteFilter with FProcess_TiketT, which is used as is and
		''' takes no formatting or parameters. Its reader also goes through AssignResult, so Rows is
		''' emptied unless the statement returns rows.
		''' </summary>
		Public Function Truncate() As ExecutionResult
			Dim hasil As ExecutionResult = new ExecutionResult()
			Dim cmd As SqlCommand = Nothing
			Dim dataReader As SqlDataReader = Nothing
			
			If SqlTransObj Is Nothing Then
				cmd = new SqlCommand()
				cmd.Connection = New SqlConnection(ConnectionString)
				cmd.CommandType = CommandType.Text
				cmd.CommandTimeout = RensaTix.Common.CommandTimeout
				cmd.CommandText = FProcess_TiketT
				cmd.Connection.Open()	
			Else
				SqlTransObj.SqlCmd.CommandType = CommandType.Text
				SqlTransObj.SqlCmd.CommandTimeout = RensaTix.Common.CommandTimeout
				SqlTransObj.SqlCmd.CommandText = FProcess_TiketT
			End If
			
			
			Try
				If SqlTransObj  Is Nothing Then
					dataReader =  cmd.ExecuteReader(CommandBehaviour)
				Else
					SqlTransObj.SqlCmd.Parameters.Clear()
					dataReader =  SqlTransObj.SqlCmd.ExecuteReader()
				End If 
				hasil.IsHasResult = AssignResult(dataReader)
				dataReader.Close() 
				dataReader =  Nothing
				hasil.Result = RESULTTYPE.SUCCESS
				
			Catch ex As Exception
				If dataReader IsNot Nothing Then dataReader.Close()
				hasil.MessageException = ex.Message
				hasil.Result = RESULTTYPE.FAILED
			End Try
			If SqlTransObj  Is Nothing Then
				cmd.Connection.Close()
				cmd.Dispose()
			End IF
			LastExecutionResult = hasil
			Return hasil
		End Function	
		
		
		''' <summary>
		''' The key is stored in pkKodePerjalanan and pkNomorBangku before the query runs, so those
		''' fields hold the new key even if the lookup fails or finds nothing. The matching row is
		''' loaded into UpdateRow, not into Rows.
		''' </summary>
		Public Function BeginUpdate(pKodePerjalanan As String ,pNomorBangku As String ) As ExecutionResult
			pkKodePerjalanan = pKodePerjalanan
			pkNomorBangku = pNomorBangku
			Dim hasil As ExecutionResult = new ExecutionResult()
			Dim cmd As SqlCommand = Nothing
			Dim dataReader As SqlDataReader = Nothing
			
			If SqlTransObj Is Nothing Then
				cmd = new SqlCommand()
				cmd.Connection = New SqlConnection(ConnectionString)
				cmd.CommandType = CommandType.Text
				cmd.CommandTimeout = RensaTix.Common.CommandTimeout
				cmd.CommandText = FProcess_TiketSK
				cmd.Connection.Open()	
			Else
				SqlTransObj.SqlCmd.CommandType = CommandType.Text
				SqlTransObj.SqlCmd.CommandTimeout = RensaTix.Common.CommandTimeout
				SqlTransObj.SqlCmd.CommandText = FProcess_TiketSK
			End If
			
			
			
			
			Try
				If SqlTransObj Is Nothing Then
					cmd.Parameters.Add("@pKodePerjalanan",SqlDBType.VarChar)
					cmd.Parameters(0).Value =  pKodePerjalanan
					cmd.Parameters.Add("@pNomorBangku",SqlDBType.VarChar)
					cmd.Parameters(1).Value =  pNomorBangku
					dataReader =  cmd.ExecuteReader(CommandBehaviour)
				Else
					SqlTransObj.SqlCmd.Parameters.Clear()
					SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan",SqlDBType.VarChar)
					SqlTransObj.SqlCmd.Parameters(0).Value = pKodePerjalanan
					SqlTransObj.SqlCmd.Parameters.Add("@pNomorBangku",SqlDBType.VarChar)
					SqlTransObj.SqlCmd.Parameters(1).Value = pNomorBangku
					dataReader =  SqlTransObj.SqlCmd.ExecuteReader()
				End If
				' Rows is cleared and UpdateRow replaced before reading, so after a miss Rows is
				' empty and UpdateRow is a fresh row with no values.
				Rows.Clear()
				UpdateRow = New Process_TiketRow
				' EMPTY remains only if no row is read. Each row read overwrites every field, so
				' with two matches the second one wins. IsHasResult is never set by this method.
				hasil.Result = RESULTTYPE.EMPTY
        		While dataReader.Read()
					' Columns 0 to 2 are cast without a null check. A DBNull there raises an
					' exception inside the Try, and the result is FAILED.
					UpdateRow.KodeTiket =   Ctype(dataReader(0),String)
					UpdateRow.KodePerjalanan =   Ctype(dataReader(1),String)
					UpdateRow.NomorBangku =   Ctype(dataReader(2),String)
					UpdateRow.NamaPenumpang =   Ctype(IIf(dataReader.IsDBNull(3), Nothing, dataReader(3)),String)
					UpdateRow.NoHP =   Ctype(IIf(dataReader.IsDBNull(4), Nothing, dataReader(4)),String)
					If dataReader.IsDBNull(5) Then
						UpdateRow.Harga =   Nothing
					Else 
						' Harga is converted with CDbl, the same as in AssignResult.
						UpdateRow.Harga =   CDbl(dataReader(5))
					End If
					UpdateRow.ScanTiket =   Ctype(IIf(dataReader.IsDBNull(6), Nothing, dataReader(6)),String)
					UpdateRow.TanggalScan =   CType(IIf(dataReader.IsDBNull(7), Nothing, dataReader(7)),DateTime?)
					UpdateRow.ScanTiketBy =   Ctype(IIf(dataReader.IsDBNull(8), Nothing, dataReader(8)),String)
					UpdateRow.KodePickup =   Ctype(IIf(dataReader.IsDBNull(9), Nothing, dataReader(9)),String)
					UpdateRow.KodeDestinasi =   Ctype(IIf(dataReader.IsDBNull(10), Nothing, dataReader(10)),String)
					UpdateRow.KodeAgen =   Ctype(IIf(dataReader.IsDBNull(11), Nothing, dataReader(11)),String)
					UpdateRow.ScanCheckPoint =   Ctype(IIf(dataReader.IsDBNull(12), Nothing, dataReader(12)),String)
					UpdateRow.TanggalScanCP =   CType(IIf(dataReader.IsDBNull(13), Nothing, dataReader(13)),DateTime?)
					UpdateRow.ScanCheckPointBy =   Ctype(IIf(dataReader.IsDBNull(14), Nothing, dataReader(14)),String)
					UpdateRow.ScanKuponMakan =   Ctype(IIf(dataReader.IsDBNull(15), Nothing, dataReader(15)),String)
					UpdateRow.TanggalScanKM =   CType(IIf(dataReader.IsDBNull(16), Nothing, dataReader(16)),DateTime?)
					UpdateRow.ScanKuponMakanBy =   Ctype(IIf(dataReader.IsDBNull(17), Nothing, dataReader(17)),String)
					UpdateRow.Refund =   Ctype(IIf(dataReader.IsDBNull(18), Nothing, dataReader(18)),String)
					UpdateRow.CB =   Ctype(IIf(dataReader.IsDBNull(19), Nothing, dataReader(19)),String)
					UpdateRow.CO =   CType(IIf(dataReader.IsDBNull(20), Nothing, dataReader(20)),DateTime?)
					UpdateRow.MB =   Ctype(IIf(dataReader.IsDBNull(21), Nothing, dataReader(21)),String)
					UpdateRow.MO =   CType(IIf(dataReader.IsDBNull(22), Nothing, dataReader(22)),DateTime?)
					UpdateRow.BookingId =   Ctype(IIf(dataReader.IsDBNull(23), Nothing, dataReader(23)),String)
					UpdateRow.BookingStatus =   Ctype(IIf(dataReader.IsDBNull(24), Nothing, dataReader(24)),String)
					UpdateRow.IdentityNo =   Ctype(IIf(dataReader.IsDBNull(25), Nothing, dataReader(25)),String)
					UpdateRow.IdentityType =   Ctype(IIf(dataReader.IsDBNull(26), Nothing, dataReader(26)),String)
					If dataReader.IsDBNull(27) Then
						' Here a null IdMenuMakanan is assigned Nothing, whereas AssignResult
						' assigns 0.
						UpdateRow.IdMenuMakanan =   Nothing
					Else 
						UpdateRow.IdMenuMakanan =   CType(dataReader(27), integer)
					End If
					UpdateRow.PaymentNo =   Ctype(IIf(dataReader.IsDBNull(28), Nothing, dataReader(28)),String)
					UpdateRow.PaymentDate =   CType(IIf(dataReader.IsDBNull(29), Nothing, dataReader(29)),DateTime?)
					hasil.Result = RESULTTYPE.SUCCESS
				End While 
				dataReader.Close() 
				dataReader =  Nothing
			Catch ex As Exception
				If dataReader IsNot Nothing Then dataReader.Close()
				hasil.MessageException = ex.Message
				' On a failure partway through a row, UpdateRow keeps whatever fields were
				' assigned before the exception.
				hasil.Result = RESULTTYPE.FAILED
			End Try
			If SqlTransObj Is Nothing Then
				cmd.Connection.Close()
				cmd.Dispose()
			End If
			LastExecutionResult = hasil
			Return hasil
		End Function
		
End Class
