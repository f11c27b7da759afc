Imports System.Data.SqlClient

''' <summary>
''' Wraps one SQL Server table in a data-access object that runs reads, inserts, key and filter
''' updates, deletes, truncation and bulk copy, and keeps the latest result in memory. Each command
''' method runs SQL and passes the returned reader to AssignResult, which refills the shared Rows
''' list, then records an ExecutionResult in LastExecutionResult. Every method works in one of two
''' modes, chosen by constructor: its own short-lived connection, or a shared SqlTrans command whose
''' connection and transaction the caller owns. Updating by key takes two calls: BeginUpdate loads
''' the row into UpdateRow and remembers its key, the caller edits UpdateRow, and Update writes it
''' back.
''' </summary>
Public Class Process_Rekapitulasi_DetailTemp
	Public ConnectionString As String = ""
	''' <summary>
	''' Applied only on the own-connection path, so closing the reader also closes that connection;
	''' the transaction path calls ExecuteReader without it and leaves the shared connection open.
	''' </summary>
	Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
	''' <summary>
	''' Replaced by each command method except IsKeyAvailable, which only passes through
	''' GetDataByKey, and Update when no key has been set.
	''' </summary>
	Public LastExecutionResult As New ExecutionResult
	''' <summary>
	''' Filled by AssignResult from the most recent result set; each call clears it first, so it
	''' never accumulates rows across calls.
	''' </summary>
	Public Rows As New List(Of Process_Rekapitulasi_DetailTempRow)
	''' <summary>
	''' Holds the row loaded by BeginUpdate; the caller edits its fields and Update sends every
	''' field back, with Nothing written as NULL.
	''' </summary>
	Public UpdateRow As New Process_Rekapitulasi_DetailTempRow
	''' <summary>
	''' Queue of rows for BulkInsert, which clears it only after the bulk copy succeeds, so on
	''' failure the rows stay queued for another attempt.
	''' </summary>
	Public InsertRow As New List(Of Process_Rekapitulasi_DetailTempRow)
	''' <summary>
	''' Pairs of column names and header texts, rebuilt by PrepareNewColName each time the DataTable
	''' property is read.
	''' </summary>
	Dim SubColNameList As New List(Of SubsColName)
#Region " Local Variable "
	''' <summary>
	''' Set only by the transaction constructor; while it is Nothing every method opens and disposes
	''' its own connection from ConnectionString.
	''' </summary>
	Dim SqlTransObj As SqlTrans
	''' <summary>
	''' Key captured by BeginUpdate and used by Update in its WHERE clause, so editing
	''' UpdateRow.TempId afterwards does not change which row is updated.
	''' </summary>
	Dim pkTempId As Object = Nothing
	Dim FProcess_Rekapitulasi_DetailTempSA As String = _
		"SELECT [TempId], [TempGuid], [TempStatus], [NoPengiriman], " & _
		"[FlagRekapitulasi], [CB], [CO], [MB], [MO] " & _
		"FROM [Process_Rekapitulasi_DetailTemp];"
	''' <summary>
	''' {0} takes a raw T-SQL predicate, placed into the text as is, so the caller writes quoting
	''' and literals itself, e.g. "[NoPengiriman] = 'A1'".
	''' </summary>
	Dim FProcess_Rekapitulasi_DetailTempSAF As String = _
		"SELECT [TempId], [TempGuid], [TempStatus], [NoPengiriman], " & _
		"[FlagRekapitulasi], [CB], [CO], [MB], [MO] " & _
		"FROM [Process_Rekapitulasi_DetailTemp] " & _
		"WHERE {0};"
	''' <summary>
	''' String.Format fills {0} with the filter and {1} with the row count, the reverse of their
	''' order in the text.
	''' </summary>
	Dim FProcess_Rekapitulasi_DetailTempSAFTOPN As String = _
		"SELECT TOP {1} [TempId], [TempGuid], [TempStatus], [NoPengiriman], " & _
		"[FlagRekapitulasi], [CB], [CO], [MB], [MO] " & _
		"FROM [Process_Rekapitulasi_DetailTemp] " & _
		"WHERE {0};"
	Dim FProcess_Rekapitulasi_DetailTempSK As String = _
		"SELECT [TempId], [TempGuid], [TempStatus], [NoPengiriman], " & _
		"[FlagRekapitulasi], [CB], [CO], [MB], [MO] " & _
		"FROM [Process_Rekapitulasi_DetailTemp] " & _
		"WHERE [TempId] = @pTempId;"
	''' <summary>
	''' Inserts, then selects the new row by SCOPE_IDENTITY() in the same batch, so the reader
	''' returns the row with its server-generated TempId.
	''' </summary>
	Dim FProcess_Rekapitulasi_DetailTempI As String = _
		"INSERT INTO [Process_Rekapitulasi_DetailTemp] ([TempGuid], [TempStatus], [NoPengiriman], [FlagRekapitulasi], [CB], [CO], [MB], [MO]) " & _
		"VALUES (@pTempGuid, @pTempStatus, @pNoPengiriman, @pFlagRekapitulasi, @pCB, @pCO, @pMB, @pMO); " & _
		"SELECT [TempId], [TempGuid], [TempStatus], [NoPengiriman], " & _
		"[FlagRekapitulasi], [CB], [CO], [MB], [MO] " & _
		"FROM [Process_Rekapitulasi_DetailTemp] " & _
		"WHERE [TempId] = SCOPE_IDENTITY();"
	''' <summary>
	''' Selects the matching row before deleting it, so Rows ends up holding what was removed, and
	''' IsHasResult is True only if something matched.
	''' </summary>
	Dim FProcess_Rekapitulasi_DetailTempD As String = _
		"SELECT [TempId], [TempGuid], [TempStatus], [NoPengiriman], " & _
		"[FlagRekapitulasi], [CB], [CO], [MB], [MO] " & _
		"FROM [Process_Rekapitulasi_DetailTemp] " & _
		"WHERE [TempId] = @pTempId; " & _
		"DELETE FROM [Process_Rekapitulasi_DetailTemp] " & _
		"WHERE [TempId] = @pTempId;"
	''' <summary>
	''' The filter fills both {0} slots, so the same predicate picks the rows reported and the rows
	''' deleted.
	''' </summary>
	Dim FProcess_Rekapitulasi_DetailTempDF As String = _
		"SELECT [TempId], [TempGuid], [TempStatus], [NoPengiriman], " & _
		"[FlagRekapitulasi], [CB], [CO], [MB], [MO] " & _
		"FROM [Process_Rekapitulasi_DetailTemp] " & _
		"WHERE {0}; " & _
		"DELETE FROM [Process_Rekapitulasi_DetailTemp] " & _
		"WHERE {0};"
	''' <summary>
	''' Returns no result set, so AssignResult finds nothing to read and leaves Rows empty.
	''' </summary>
	Dim FProcess_Rekapitulasi_DetailTempT As String = _
		"TRUNCATE TABLE [Process_Rekapitulasi_DetailTemp];"
	''' <summary>
	''' Updates, then selects the same key, so Rows afterwards holds the values as stored after the
	''' update.
	''' </summary>
	Dim FProcess_Rekapitulasi_DetailTempU As String = _
		"UPDATE [Process_Rekapitulasi_DetailTemp] " & _
		"SET [TempGuid] = @pTempGuid, [TempStatus] = @pTempStatus, [NoPengiriman] = @pNoPengiriman, [FlagRekapitulasi] = @pFlagRekapitulasi, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO " & _
		"WHERE [TempId] = @pkTempId; " & _
		"SELECT [TempId], [TempGuid], [TempStatus], [NoPengiriman], " & _
		"[FlagRekapitulasi], [CB], [CO], [MB], [MO] " & _
		"FROM [Process_Rekapitulasi_DetailTemp] " & _
		"WHERE [TempId] = @pkTempId;"
	''' <summary>
	''' Here the select comes before the update, so unlike the key-based update Rows holds the
	''' values as they were before {1} was applied.
	''' </summary>
	Dim FProcess_Rekapitulasi_DetailTempUF As String = _
		"SELECT [TempId], [TempGuid], [TempStatus], [NoPengiriman], " & _
		"[FlagRekapitulasi], [CB], [CO], [MB], [MO] " & _
		"FROM [Process_Rekapitulasi_DetailTemp] " & _
		"WHERE {0}; " & _
		"UPDATE [Process_Rekapitulasi_DetailTemp] " & _
		"SET {1} " & _
		"WHERE {0};"
#End Region
	''' <summary>
	''' Rows(0) throws ArgumentOutOfRangeException when Rows is empty, so check RowCount or the last
	''' result first.
	''' </summary>
	Public ReadOnly Property Row As Process_Rekapitulasi_DetailTempRow
		Get
			Return Rows(0)
		End Get
	End Property
	Public ReadOnly Property RowCount As Integer
		Get
			return Rows.Count
		End Get
	End Property
	''' <summary>
	''' Builds a fresh table from Rows on each read; TempId is typed Object, CO and MO are DateTime,
	''' the rest String.
	''' </summary>
	Public ReadOnly Property Process_Rekapitulasi_DetailTempDataTable As DataTable
		Get
			Dim oTable As New DataTable("Process_Rekapitulasi_DetailTemp")
			oTable.Columns.Add("TempId", GetType(Object))
			oTable.Columns.Add("TempGuid", GetType(String))
			oTable.Columns.Add("TempStatus", GetType(String))
			oTable.Columns.Add("NoPengiriman", GetType(String))
			oTable.Columns.Add("FlagRekapitulasi", GetType(String))
			oTable.Columns.Add("CB", GetType(String))
			oTable.Columns.Add("CO", GetType(DateTime))
			oTable.Columns.Add("MB", GetType(String))
			oTable.Columns.Add("MO", GetType(DateTime))
			For Each x As Process_Rekapitulasi_DetailTempRow In Rows
				oTable.Rows.Add(x.TempId, x.TempGuid, x.TempStatus, x.NoPengiriman, x.FlagRekapitulasi, x.CB, x.CO, x.MB, x.MO)
			Next
			' Must run before ReplaceColumnName, since it fills the list that call receives.
			PrepareNewColName()
			Return (Common.ReplaceColumnName(oTable, SubColNameList))
		End Get
	End Property
	''' <summary>
	''' Clears first, so repeated reads of the DataTable property do not add duplicate pairs.
	''' </summary>
	Public Sub PrepareNewColName()
		SubColNameList.Clear()
		SubColNameList.Add(New SubsColName("TempId", "Temp Id"))
		SubColNameList.Add(New SubsColName("TempGuid", "Temp Guid"))
		SubColNameList.Add(New SubsColName("TempStatus", "Temp Status"))
		SubColNameList.Add(New SubsColName("NoPengiriman", "No Pengiriman"))
		SubColNameList.Add(New SubsColName("FlagRekapitulasi", "Flag Rekapitulasi"))
		SubColNameList.Add(New SubsColName("CB", "C B"))
		SubColNameList.Add(New SubsColName("CO", "C O"))
		SubColNameList.Add(New SubsColName("MB", "M B"))
		SubColNameList.Add(New SubsColName("MO", "M O"))
	End Sub
	''' <summary>
	''' Own-connection mode: each call opens and closes a new connection with this string.
	''' </summary>
	Public Sub New(ByVal pConnectionString As String)
		ConnectionString = pConnectionString
	End Sub
	''' <summary>
	''' Transaction mode: every call reuses pTempId-free shared SqlCmd of the given SqlTrans,
	''' overwriting its text, type, timeout and parameters; these methods never commit, roll back or
	''' close it.
	''' </summary>
	Public Sub New(ByRef pSqlTransaction As SqlTrans)
		SqlTransObj = pSqlTransaction
	End Sub
	''' <summary>
	''' Reads every row of the table into Rows; Result is EMPTY when none came back, SUCCESS
	''' otherwise, FAILED with the message on an exception.
	''' </summary>
	Public Function GetData() As ExecutionResult
		Dim oExecResult As New ExecutionResult
		Dim SqlComm As SqlCommand = Nothing
		Dim SqlDR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			SqlComm = New SqlCommand
			SqlComm.Connection = New SqlConnection(ConnectionString)
			SqlComm.CommandType = CommandType.Text
			SqlComm.CommandTimeout = Common.CommandTimeout
			SqlComm.CommandText = FProcess_Rekapitulasi_DetailTempSA
			' The connection opens before the Try, so a failed open propagates as an exception
			' instead of a FAILED result.
			SqlComm.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FProcess_Rekapitulasi_DetailTempSA
		End If
		Try
			If SqlTransObj Is Nothing Then
				SqlDR = SqlComm.ExecuteReader(CommandBehaviour)
			Else
				' The shared command may still carry parameters from an earlier call, so they are
				' cleared even though this query takes none.
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlDR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' AssignResult consumes the whole reader; it must be closed before the shared command
			' can run another reader on the same connection.
			oExecResult.IsHasResult = AssignResult(SqlDR)
			SqlDR.Close()
			SqlDR = Nothing
			If Rows.Count = 0 Then
				oExecResult.Result = RESULTTYPE.EMPTY
			Else
				oExecResult.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			' After a failure the reader, if opened, is closed so the connection is not left busy.
			If SqlDR IsNot Nothing Then SqlDR.Close()
			oExecResult.MessageException = ex.Message
			oExecResult.Result = RESULTTYPE.FAILED
		End Try
		' Only the connection this method opened is closed; in transaction mode the caller's
		' connection stays open.
		If SqlTransObj Is Nothing Then
			SqlComm.Connection.Close()
			SqlComm.Dispose()
		End If
		LastExecutionResult = oExecResult
		Return oExecResult
	End Function
	''' <summary>
	''' Loads the rows whose TempId equals pTempId; the key is bound as a VarChar parameter and
	''' converted by the server when compared with TempId.
	''' </summary>
	Public Function GetDataByKey(ByVal pTempId As Object) As ExecutionResult
		Dim oExecResult As New ExecutionResult
		Dim SqlComm As SqlCommand = Nothing
		Dim SqlDR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			SqlComm = New SqlCommand
			SqlComm.Connection = New SqlConnection(ConnectionString)
			SqlComm.CommandType = CommandType.Text
			SqlComm.CommandTimeout = Common.CommandTimeout
			SqlComm.CommandText = FProcess_Rekapitulasi_DetailTempSK
			SqlComm.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FProcess_Rekapitulasi_DetailTempSK
		End If
		Try
			If SqlTransObj Is Nothing Then
				SqlComm.Parameters.Add("@pTempId", SqlDbType.VarChar) : SqlComm.Parameters(0).Value = pTempId
				SqlDR = SqlComm.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pTempId", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(0).Value = pTempId
				SqlDR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			oExecResult.IsHasResult = AssignResult(SqlDR)
			SqlDR.Close()
			SqlDR = Nothing
			If Rows.Count = 0 Then
				oExecResult.Result = RESULTTYPE.EMPTY
			Else
				oExecResult.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If SqlDR IsNot Nothing Then SqlDR.Close()
			oExecResult.MessageException = ex.Message
			oExecResult.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			SqlComm.Connection.Close()
			SqlComm.Dispose()
		End If
		LastExecutionResult = oExecResult
		Return oExecResult
	End Function
	''' <summary>
	''' Same flow as GetData, with the caller's predicate placed into the WHERE clause.
	''' </summary>
	Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
		Dim oExecResult As New ExecutionResult
		Dim SqlComm As SqlCommand = Nothing
		Dim SqlDR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			SqlComm = New SqlCommand
			SqlComm.Connection = New SqlConnection(ConnectionString)
			SqlComm.CommandType = CommandType.Text
			SqlComm.CommandTimeout = Common.CommandTimeout
			' E.g. Filter "[TempStatus] = 'A'" gives "SELECT ... FROM
			' [Process_Rekapitulasi_DetailTemp] WHERE [TempStatus] = 'A';".
			SqlComm.CommandText = String.Format(FProcess_Rekapitulasi_DetailTempSAF, Filter)
			SqlComm.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_Rekapitulasi_DetailTempSAF, Filter)
		End If
		Try
			If SqlTransObj Is Nothing Then
				SqlDR = SqlComm.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlDR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			oExecResult.IsHasResult = AssignResult(SqlDR)
			SqlDR.Close()
			SqlDR = Nothing
			If Rows.Count = 0 Then
				oExecResult.Result = RESULTTYPE.EMPTY
			Else
				oExecResult.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If SqlDR IsNot Nothing Then SqlDR.Close()
			oExecResult.MessageException = ex.Message
			oExecResult.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			SqlComm.Connection.Close()
			SqlComm.Dispose()
		End If
		LastExecutionResult = oExecResult
		Return oExecResult
	End Function
	''' <summary>
	''' Like GetDataFilter but keeps at most NumberOfRows rows; without an ORDER BY, which rows are
	''' kept is left to the server.
	''' </summary>
	Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
		Dim oExecResult As New ExecutionResult
		Dim SqlComm As SqlCommand = Nothing
		Dim SqlDR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			SqlComm = New SqlCommand
			SqlComm.Connection = New SqlConnection(ConnectionString)
			SqlComm.CommandType = CommandType.Text
			SqlComm.CommandTimeout = Common.CommandTimeout
			' E.g. Filter "[FlagRekapitulasi] = 'Y'" and 5 give "SELECT TOP 5 ... WHERE
			' [FlagRekapitulasi] = 'Y';".
			SqlComm.CommandText = String.Format(FProcess_Rekapitulasi_DetailTempSAFTOPN, Filter, NumberOfRows)
			SqlComm.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_Rekapitulasi_DetailTempSAFTOPN, Filter, NumberOfRows)
		End If
		Try
			If SqlTransObj Is Nothing Then
				SqlDR = SqlComm.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlDR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			oExecResult.IsHasResult = AssignResult(SqlDR)
			SqlDR.Close()
			SqlDR = Nothing
			If Rows.Count = 0 Then
				oExecResult.Result = RESULTTYPE.EMPTY
			Else
				oExecResult.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If SqlDR IsNot Nothing Then SqlDR.Close()
			oExecResult.MessageException = ex.Message
			oExecResult.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			SqlComm.Connection.Close()
			SqlComm.Dispose()
		End If
		LastExecutionResult = oExecResult
		Return oExecResult
	End Function
	''' <summary>
	''' Inserts one row and returns it through Rows with its new TempId; Result is SUCCESS whenever
	''' no exception is raised, so check IsHasResult to know the row came back.
	''' </summary>
	Public Function [Insert](ByVal pTempGuid As Object, ByVal pTempStatus As Object, ByVal pNoPengiriman As Object, ByVal pFlagRekapitulasi As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
		Dim oExecResult As New ExecutionResult
		Dim SqlComm As SqlCommand = Nothing
		Dim SqlDR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			SqlComm = New SqlCommand
			SqlComm.Connection = New SqlConnection(ConnectionString)
			SqlComm.CommandType = CommandType.Text
			SqlComm.CommandTimeout = Common.CommandTimeout
			SqlComm.CommandText = FProcess_Rekapitulasi_DetailTempI
			SqlComm.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FProcess_Rekapitulasi_DetailTempI
		End If
		Try
			If SqlTransObj Is Nothing Then
				' Nothing becomes DBNull.Value, stored as NULL; all text columns go as VarChar and
				' CO and MO as DateTime, and the parameter indexes must follow the order of Add.
				SqlComm.Parameters.Add("@pTempGuid", SqlDbType.VarChar) : SqlComm.Parameters(0).Value = IIf(pTempGuid Is Nothing, DBNull.Value, pTempGuid)
				SqlComm.Parameters.Add("@pTempStatus", SqlDbType.VarChar) : SqlComm.Parameters(1).Value = IIf(pTempStatus Is Nothing, DBNull.Value, pTempStatus)
				SqlComm.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar) : SqlComm.Parameters(2).Value = IIf(pNoPengiriman Is Nothing, DBNull.Value, pNoPengiriman)
				SqlComm.Parameters.Add("@pFlagRekapitulasi", SqlDbType.VarChar) : SqlComm.Parameters(3).Value = IIf(pFlagRekapitulasi Is Nothing, DBNull.Value, pFlagRekapitulasi)
				SqlComm.Parameters.Add("@pCB", SqlDbType.VarChar) : SqlComm.Parameters(4).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
				SqlComm.Parameters.Add("@pCO", SqlDbType.DateTime) : SqlComm.Parameters(5).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
				SqlComm.Parameters.Add("@pMB", SqlDbType.VarChar) : SqlComm.Parameters(6).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
				SqlComm.Parameters.Add("@pMO", SqlDbType.DateTime) : SqlComm.Parameters(7).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
				SqlDR = SqlComm.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pTempGuid", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pTempGuid Is Nothing, DBNull.Value, pTempGuid)
				SqlTransObj.SqlCmd.Parameters.Add("@pTempStatus", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTempStatus Is Nothing, DBNull.Value, pTempStatus)
				SqlTransObj.SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pNoPengiriman Is Nothing, DBNull.Value, pNoPengiriman)
				SqlTransObj.SqlCmd.Parameters.Add("@pFlagRekapitulasi", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pFlagRekapitulasi Is Nothing, DBNull.Value, pFlagRekapitulasi)
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
				SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
				SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
				SqlDR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' The INSERT's own row count comes first in the batch, but ExecuteReader positions the
			' reader on the first result set, which is the SELECT of the new row.
			oExecResult.IsHasResult = AssignResult(SqlDR)
			SqlDR.Close()
			SqlDR = Nothing
			oExecResult.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If SqlDR IsNot Nothing Then SqlDR.Close()
			oExecResult.MessageException = ex.Message
			oExecResult.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			SqlComm.Connection.Close()
			SqlComm.Dispose()
		End If
		LastExecutionResult = oExecResult
		Return oExecResult
	End Function
	''' <summary>
	''' Deletes the row with the given key; Rows holds the removed row, and Result is SUCCESS even
	''' when no row matched, so IsHasResult tells whether anything was deleted.
	''' </summary>
	Public Function DeleteByKey(ByVal pTempId As Object) As ExecutionResult
		Dim oExecResult As New ExecutionResult
		Dim SqlComm As SqlCommand = Nothing
		Dim SqlDR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			SqlComm = New SqlCommand
			SqlComm.Connection = New SqlConnection(ConnectionString)
			SqlComm.CommandType = CommandType.Text
			SqlComm.CommandTimeout = Common.CommandTimeout
			SqlComm.CommandText = FProcess_Rekapitulasi_DetailTempD
			SqlComm.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FProcess_Rekapitulasi_DetailTempD
		End If
		Try
			If SqlTransObj Is Nothing Then
				SqlComm.Parameters.Add("@pTempId", SqlDbType.VarChar) : SqlComm.Parameters(0).Value = pTempId
				SqlDR = SqlComm.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pTempId", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(0).Value = pTempId
				SqlDR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' Reads the SELECT that ran before the DELETE, so these are the rows as they were just
			' before removal.
			oExecResult.IsHasResult = AssignResult(SqlDR)
			SqlDR.Close()
			SqlDR = Nothing
			oExecResult.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If SqlDR IsNot Nothing Then SqlDR.Close()
			oExecResult.MessageException = ex.Message
			oExecResult.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			SqlComm.Connection.Close()
			SqlComm.Dispose()
		End If
		LastExecutionResult = oExecResult
		Return oExecResult
	End Function
	''' <summary>
	''' Deletes every row matching the raw predicate after selecting them into Rows; an empty or
	''' invalid Filter makes the SQL fail and the result FAILED.
	''' </summary>
	Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
		Dim oExecResult As New ExecutionResult
		Dim SqlComm As SqlCommand = Nothing
		Dim SqlDR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			SqlComm = New SqlCommand
			SqlComm.Connection = New SqlConnection(ConnectionString)
			SqlComm.CommandType = CommandType.Text
			SqlComm.CommandTimeout = Common.CommandTimeout
			SqlComm.CommandText = String.Format(FProcess_Rekapitulasi_DetailTempDF, Filter)
			SqlComm.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_Rekapitulasi_DetailTempDF, Filter)
		End If
		Try
			If SqlTransObj Is Nothing Then
				SqlDR = SqlComm.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlDR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' Rows now lists the deleted rows, e.g. three matches leave RowCount at 3 even though
			' the table no longer holds them.
			oExecResult.IsHasResult = AssignResult(SqlDR)
			SqlDR.Close()
			SqlDR = Nothing
			oExecResult.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If SqlDR IsNot Nothing Then SqlDR.Close()
			oExecResult.MessageException = ex.Message
			oExecResult.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			SqlComm.Connection.Close()
			SqlComm.Dispose()
		End If
		LastExecutionResult = oExecResult
		Return oExecResult
	End Function
	''' <summary>
	''' Removes all rows from the table in one statement; in transaction mode it becomes part of the
	''' caller's transaction.
	''' </summary>
	Public Function Truncate() As ExecutionResult
		Dim oExecResult As New ExecutionResult
		Dim SqlComm As SqlCommand = Nothing
		Dim SqlDR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			SqlComm = New SqlCommand
			SqlComm.Connection = New SqlConnection(ConnectionString)
			SqlComm.CommandType = CommandType.Text
			SqlComm.CommandTimeout = Common.CommandTimeout
			SqlComm.CommandText = FProcess_Rekapitulasi_DetailTempT
			SqlComm.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FProcess_Rekapitulasi_DetailTempT
		End If
		Try
			If SqlTransObj Is Nothing Then
				SqlDR = SqlComm.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlDR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' There is no result set, so this clears Rows and IsHasResult comes back False even on
			' success.
			oExecResult.IsHasResult = AssignResult(SqlDR)
			SqlDR.Close()
			SqlDR = Nothing
			oExecResult.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If SqlDR IsNot Nothing Then SqlDR.Close()
			oExecResult.MessageException = ex.Message
			oExecResult.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			SqlComm.Connection.Close()
			SqlComm.Dispose()
		End If
		LastExecutionResult = oExecResult
		Return oExecResult
	End Function
	''' <summary>
	''' First step of an edit: remembers the key for Update and loads the matching row into
	''' UpdateRow, not into Rows.
	''' </summary>
	Public Function BeginUpdate(ByVal pTempId As Object) As ExecutionResult
		' Stored before the query runs, so the key is kept for Update even if no row is found or
		' the read fails.
		pkTempId = pTempId
		Dim oExecResult As New ExecutionResult
		Dim SqlComm As SqlCommand = Nothing
		Dim SqlDR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			SqlComm = New SqlCommand
			SqlComm.Connection = New SqlConnection(ConnectionString)
			SqlComm.CommandType = CommandType.Text
			SqlComm.CommandTimeout = Common.CommandTimeout
			SqlComm.CommandText = FProcess_Rekapitulasi_DetailTempSK
			SqlComm.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FProcess_Rekapitulasi_DetailTempSK
		End If
		Try
			If SqlTransObj Is Nothing Then
				SqlComm.Parameters.Add("@pTempId", SqlDbType.VarChar) : SqlComm.Parameters(0).Value = pTempId
				SqlDR = SqlComm.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pTempId", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(0).Value = pTempId
				SqlDR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' Rows is emptied here and not refilled, so after BeginUpdate, Rows and RowCount no
			' longer show the previous query.
			Rows.Clear()
			UpdateRow = New Process_Rekapitulasi_DetailTempRow
			oExecResult.Result = RESULTTYPE.EMPTY
			' Result stays EMPTY unless a row is read; if several rows match, each overwrites
			' UpdateRow and the last one read is kept.
			While SqlDR.Read
				If SqlDR.IsDBNull(0) Then
					UpdateRow.TempId = Nothing
				Else
					UpdateRow.TempId = CInt(SqlDR(0))
				End If
				' IIf evaluates both arguments, so SqlDR(n) is read even for a NULL column; the
				' IsDBNull test only decides which value is stored.
				UpdateRow.TempGuid = IIf(SqlDR.IsDBNull(1), Nothing, SqlDR(1))
				UpdateRow.TempStatus = IIf(SqlDR.IsDBNull(2), Nothing, SqlDR(2))
				UpdateRow.NoPengiriman = IIf(SqlDR.IsDBNull(3), Nothing, SqlDR(3))
				UpdateRow.FlagRekapitulasi = IIf(SqlDR.IsDBNull(4), Nothing, SqlDR(4))
				UpdateRow.CB = IIf(SqlDR.IsDBNull(5), Nothing, SqlDR(5))
				UpdateRow.CO = IIf(SqlDR.IsDBNull(6), Nothing, SqlDR(6))
				UpdateRow.MB = IIf(SqlDR.IsDBNull(7), Nothing, SqlDR(7))
				UpdateRow.MO = IIf(SqlDR.IsDBNull(8), Nothing, SqlDR(8))
				oExecResult.Result = RESULTTYPE.SUCCESS
			End While
			SqlDR.Close()
			SqlDR = Nothing
		Catch ex As Exception
			If SqlDR IsNot Nothing Then SqlDR.Close()
			oExecResult.MessageException = ex.Message
			oExecResult.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			SqlComm.Connection.Close()
			SqlComm.Dispose()
		End If
		LastExecutionResult = oExecResult
		Return oExecResult
	End Function
	''' <summary>
	''' Second step of an edit: writes all UpdateRow fields back to the row whose key BeginUpdate
	''' stored, then reloads that row into Rows.
	''' </summary>
	Public Function Update() As ExecutionResult
		' Until BeginUpdate has stored a key, returns a blank ExecutionResult without touching the
		' database or LastExecutionResult.
		If pkTempId = Nothing Then Return New ExecutionResult
		Dim oExecResult As New ExecutionResult
		Dim SqlComm As SqlCommand = Nothing
		Dim SqlDR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			SqlComm = New SqlCommand
			SqlComm.Connection = New SqlConnection(ConnectionString)
			SqlComm.CommandType = CommandType.Text
			SqlComm.CommandTimeout = Common.CommandTimeout
			SqlComm.CommandText = FProcess_Rekapitulasi_DetailTempU
			SqlComm.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FProcess_Rekapitulasi_DetailTempU
		End If
		Try
			If SqlTransObj Is Nothing Then
				GetDataByKey(pkTempId)
				' @pkTempId is the key stored by BeginUpdate and drives the WHERE of both the
				' UPDATE and the following SELECT.
				SqlComm.Parameters.Add("@pkTempId", SqlDbType.VarChar) : SqlComm.Parameters(0).Value = pkTempId
				SqlComm.Parameters.Add("@ppkTempId", SqlDbType.VarChar) : SqlComm.Parameters(1).Value = UpdateRow.TempId
				SqlComm.Parameters.Add("@pTempGuid", SqlDbType.VarChar) : SqlComm.Parameters(2).Value = IIf(UpdateRow.TempGuid Is Nothing, DBNull.Value, UpdateRow.TempGuid)
				SqlComm.Parameters.Add("@pTempStatus", SqlDbType.VarChar) : SqlComm.Parameters(3).Value = IIf(UpdateRow.TempStatus Is Nothing, DBNull.Value, UpdateRow.TempStatus)
				SqlComm.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar) : SqlComm.Parameters(4).Value = IIf(UpdateRow.NoPengiriman Is Nothing, DBNull.Value, UpdateRow.NoPengiriman)
				SqlComm.Parameters.Add("@pFlagRekapitulasi", SqlDbType.VarChar) : SqlComm.Parameters(5).Value = IIf(UpdateRow.FlagRekapitulasi Is Nothing, DBNull.Value, UpdateRow.FlagRekapitulasi)
				SqlComm.Parameters.Add("@pCB", SqlDbType.VarChar) : SqlComm.Parameters(6).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
				SqlComm.Parameters.Add("@pCO", SqlDbType.DateTime) : SqlComm.Parameters(7).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
				SqlComm.Parameters.Add("@pMB", SqlDbType.VarChar) : SqlComm.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				SqlComm.Parameters.Add("@pMO", SqlDbType.DateTime) : SqlComm.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				SqlDR = SqlComm.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pkTempId", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(0).Value = pkTempId
				SqlTransObj.SqlCmd.Parameters.Add("@ppkTempId", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.TempId
				SqlTransObj.SqlCmd.Parameters.Add("@pTempGuid", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.TempGuid Is Nothing, DBNull.Value, UpdateRow.TempGuid)
				SqlTransObj.SqlCmd.Parameters.Add("@pTempStatus", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.TempStatus Is Nothing, DBNull.Value, UpdateRow.TempStatus)
				SqlTransObj.SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.NoPengiriman Is Nothing, DBNull.Value, UpdateRow.NoPengiriman)
				SqlTransObj.SqlCmd.Parameters.Add("@pFlagRekapitulasi", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.FlagRekapitulasi Is Nothing, DBNull.Value, UpdateRow.FlagRekapitulasi)
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
				SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				SqlDR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' Reads the post-update SELECT; Result is SUCCESS whenever no exception occurs, even
			' if the key no longer exists, and then IsHasResult is False.
			oExecResult.IsHasResult = AssignResult(SqlDR)
			SqlDR.Close()
			SqlDR = Nothing
			oExecResult.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If SqlDR IsNot Nothing Then SqlDR.Close()
			oExecResult.MessageException = ex.Message
			oExecResult.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			SqlComm.Connection.Close()
			SqlComm.Dispose()
		End If
		LastExecutionResult = oExecResult
		Return oExecResult
	End Function
	''' <summary>
	''' Applies SetValues as a raw SET clause to rows matching Filter, e.g. Filter "[NoPengiriman] =
	''' 'A1'" and SetValues "[TempStatus] = 'X'".
	''' </summary>
	Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
		Dim oExecResult As New ExecutionResult
		Dim SqlComm As SqlCommand = Nothing
		Dim SqlDR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			SqlComm = New SqlCommand
			SqlComm.Connection = New SqlConnection(ConnectionString)
			SqlComm.CommandType = CommandType.Text
			SqlComm.CommandTimeout = Common.CommandTimeout
			' Filter fills both {0} slots and SetValues fills {1}; both are placed into the text
			' as written.
			SqlComm.CommandText = String.Format(FProcess_Rekapitulasi_DetailTempUF, Filter, SetValues)
			SqlComm.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_Rekapitulasi_DetailTempUF, Filter, SetValues)
		End If
		Try
			If SqlTransObj Is Nothing Then
				SqlDR = SqlComm.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlDR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' Rows gets the matching rows as they were before SetValues was applied, since the
			' SELECT runs first.
			oExecResult.IsHasResult = AssignResult(SqlDR)
			SqlDR.Close()
			SqlDR = Nothing
			oExecResult.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If SqlDR IsNot Nothing Then SqlDR.Close()
			oExecResult.MessageException = ex.Message
			oExecResult.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			SqlComm.Connection.Close()
			SqlComm.Dispose()
		End If
		LastExecutionResult = oExecResult
		Return oExecResult
	End Function
	''' <summary>
	''' Writes every row queued in InsertRow in one bulk copy and reports SUCCESS or FAILED; Rows is
	''' not touched.
	''' </summary>
	Public Function BulkInsert() As ExecutionResult
		Dim oExecResult As New ExecutionResult
		Try
			Dim oTable As New DataTable("Process_Rekapitulasi_DetailTemp")
			' Columns are added untyped, as String, in the same order as the table; SqlBulkCopy
			' without column mappings matches by position, so RowArray must list values in this
			' order.
			oTable.Columns.Add("TempId")
			oTable.Columns.Add("TempGuid")
			oTable.Columns.Add("TempStatus")
			oTable.Columns.Add("NoPengiriman")
			oTable.Columns.Add("FlagRekapitulasi")
			oTable.Columns.Add("CB")
			oTable.Columns.Add("CO")
			oTable.Columns.Add("MB")
			oTable.Columns.Add("MO")
			For Each x As Process_Rekapitulasi_DetailTempRow In InsertRow
				' Each RowArray fills one row; an array with more values than the nine columns
				' makes Rows.Add throw and the whole call FAILED before anything is sent.
				oTable.Rows.Add(x.RowArray)
			Next
			If SqlTransObj Is Nothing Then
				' Own-connection mode opens a connection just for the copy; both Using blocks
				' dispose the copier and the connection even when WriteToServer throws.
				Using sqlConnection As New SqlConnection(ConnectionString)
					sqlConnection.Open()
					Using sqlBulkCopy As New SqlBulkCopy(sqlConnection)
						sqlBulkCopy.DestinationTableName = "Process_Rekapitulasi_DetailTemp"
						sqlBulkCopy.WriteToServer(oTable)
					End Using
					oTable.Dispose()
					oExecResult.Result = RESULTTYPE.SUCCESS
				End Using
			Else
				' Transaction mode passes the shared connection and transaction so the copy
				' commits or rolls back with the caller's other work.
				Using sqlBulkCopy As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
					sqlBulkCopy.DestinationTableName = "Process_Rekapitulasi_DetailTemp"
					sqlBulkCopy.WriteToServer(oTable)
				End Using
				oTable.Dispose()
				oExecResult.Result = RESULTTYPE.SUCCESS
			End If
			' Reached only after a successful copy; an exception skips this line, so the queued
			' rows remain in InsertRow.
			InsertRow.Clear()
		Catch ex As Exception
			oExecResult.MessageException = ex.Message
			oExecResult.Result = RESULTTYPE.FAILED
		End Try
		LastExecutionResult = oExecResult
		Return oExecResult
	End Function
	''' <summary>
	''' True when GetDataByKey finds at least one row with the key; as a side effect Rows and
	''' LastExecutionResult are replaced by that lookup.
	''' </summary>
	Public Function IsKeyAvailable(ByVal pTempId As Object) As Boolean
		Try
			If Me.GetDataByKey(pTempId).IsHasResult Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			Throw
		End Try
	End Function
	''' <summary>
	''' Shared by the command methods: turns every row of the reader's current result set into a row
	''' object, replaces Rows with them and reports whether any were found.
	''' </summary>
	Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
		' Cleared before reading, so a query returning nothing leaves Rows empty, not holding the
		' last call's rows.
		Rows.Clear()
		While Dr.Read
			Dim oRow As New Process_Rekapitulasi_DetailTempRow
			If Dr.IsDBNull(0) Then
				oRow.TempId = Nothing
			Else
				' CInt converts the key; a value outside the Integer range would throw, and the
				' calling method would report FAILED.
				oRow.TempId = CInt(Dr(0))
			End If
			' Columns are read by position 0 to 8, so they depend on the SELECT column order
			' shared by every query text in this class.
			oRow.TempGuid = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
			oRow.TempStatus = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
			oRow.NoPengiriman = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
			oRow.FlagRekapitulasi = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
			oRow.CB = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
			oRow.CO = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
			oRow.MB = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
			oRow.MO = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
			Rows.Add(oRow)
		End While
		' E.g. a reader with two rows leaves RowCount at 2 and returns True; an empty reader
		' returns False.
		If Rows.Count > 0 Then
			Return True
		Else
			Return False
		End If
	End Function

End Class
