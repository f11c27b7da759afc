''' <summary>
''' Maps the Helper_SPJ table to objects, keeping the rows read last in Rows and each call's outcome
''' in LastExecutionResult. Each command runs on its own connection when built from a connection
''' string, or on the SqlCommand, connection and transaction of a supplied SqlTrans. Every read,
''' insert, update and delete ends with a SELECT that AssignResult turns into Helper_SPJRow objects,
''' so Rows holds the rows the command touched. Edits by key need BeginUpdate first: it remembers
''' the key and loads UpdateRow, which the caller edits before calling Update. BulkInsert writes the
''' rows queued in InsertRow in one bulk copy, and Helper_SPJDataTable copies Rows into a DataTable
''' with readable column names.
''' </summary>
Public Class Helper_SPJ
	''' <summary>
	''' Only used when no SqlTrans was given; in transaction mode every command uses the
	''' transaction's own connection instead.
	''' </summary>
	Public ConnectionString As String = ""
	''' <summary>
	''' Passed to ExecuteReader only on the connection path. With CloseConnection, closing the
	''' reader also closes the connection it opened; the transaction path never uses it, so the
	''' shared connection stays open.
	''' </summary>
	Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
	''' <summary>
	''' Every method that runs a command overwrites this with its own result before returning. The
	''' only exception is Update's early return when no key is set.
	''' </summary>
	Public LastExecutionResult As ExecutionResult = New ExecutionResult()
	''' <summary>
	''' Shortcut to the first row of the last result. It throws an ArgumentOutOfRangeException when
	''' Rows is empty, so check RowCount or the result type first.
	''' </summary>
	Public ReadOnly Property Row As Helper_SPJRow
		Get
			Return Rows(0)
		End Get
	End Property
	''' <summary>
	''' Refilled by AssignResult after every command, so it always reflects the most recent call.
	''' BeginUpdate empties it and leaves it empty.
	''' </summary>
	Public Rows As List(Of Helper_SPJRow) = New List(Of Helper_SPJRow)
	Public ReadOnly Property RowCount() As Integer
		Get
			Return Rows.Count
		End Get
	End Property
	''' <summary>
	''' Filled by BeginUpdate from the stored row and edited by the caller; Update sends all of its
	''' fields, including KodeJalan as the row's new key.
	''' </summary>
	Public UpdateRow As New Helper_SPJRow
	''' <summary>
	''' Queue for BulkInsert. It is emptied only after a successful copy, so a failed copy leaves
	''' the rows here for another attempt.
	''' </summary>
	Public InsertRow As List(Of Helper_SPJRow) = New List(Of Helper_SPJRow)
	''' <summary>
	''' Builds a fresh typed table on each read, so later changes to Rows are not reflected in a
	''' table returned earlier.
	''' </summary>
	Public ReadOnly Property Helper_SPJDataTable() As DataTable
		Get
			' Columns are added in the same order as the array indexes filled below; the two must
			' stay in step, because DataRowCollection.Add assigns array items to columns by
			' position.
			Dim dt As New DataTable("Helper_SPJ")
			dt.Columns.Add("KodeJalan", GetType(System.String))
			dt.Columns.Add("KodePerjalanan", GetType(System.String))
			dt.Columns.Add("JumlahPenumpang", GetType(System.Int32))
			dt.Columns.Add("TotalPenjualan", GetType(System.Decimal))
			dt.Columns.Add("TitipanUangJKT", GetType(System.Decimal))
			dt.Columns.Add("Catatan", GetType(System.String))
			dt.Columns.Add("UangBekal", GetType(System.Decimal))
			dt.Columns.Add("NoPlatKendaraan", GetType(System.String))
			dt.Columns.Add("Asal", GetType(System.String))
			dt.Columns.Add("Tujuan", GetType(System.String))
			dt.Columns.Add("Rute", GetType(System.String))
			dt.Columns.Add("TanggalJalan", GetType(System.DateTime))
			dt.Columns.Add("Supir", GetType(System.String))
			dt.Columns.Add("Kenek", GetType(System.String))
			dt.Columns.Add("CB", GetType(System.String))
			dt.Columns.Add("CO", GetType(System.DateTime))
			dt.Columns.Add("MB", GetType(System.String))
			dt.Columns.Add("MO", GetType(System.DateTime))
			' One DataTable row per entry in Rows, in list order; an empty Rows gives a table with
			' columns and no rows.
			For Each rowData As Helper_SPJRow In Rows
				' Dim r(17) declares indexes 0 to 17, which is 18 slots, one per column added
				' above.
				Dim r(17) As Object

				r(0) = rowData.KodeJalan
				r(1) = rowData.KodePerjalanan
				r(2) = rowData.JumlahPenumpang
				r(3) = rowData.TotalPenjualan
				r(4) = rowData.TitipanUangJKT
				r(5) = rowData.Catatan
				r(6) = rowData.UangBekal
				r(7) = rowData.NoPlatKendaraan
				r(8) = rowData.Asal
				r(9) = rowData.Tujuan
				r(10) = rowData.Rute
				r(11) = rowData.TanggalJalan
				r(12) = rowData.Supir
				r(13) = rowData.Kenek
				r(14) = rowData.CB
				r(15) = rowData.CO
				r(16) = rowData.MB
				r(17) = rowData.MO
				dt.Rows.Add(r)
			Next
			' Rebuilds the rename list just before use, so the mapping always covers all 18
			' columns, even if the list was never prepared.
			PrepareNewColName()
			'-- now change the column name
			Return Common.ReplaceColumnName(dt, SubColNameList)
		End Get
	End Property

	''' <summary>
	''' Pairs of stored column name and display name, consumed by Common.ReplaceColumnName.
	''' </summary>
	Private SubColNameList As New List(Of SubsColName)
	''' <summary>
	''' Public, so it can be called on its own; it is also called by Helper_SPJDataTable each time
	''' the table is built.
	''' </summary>
	Public Sub PrepareNewColName()
		' Clearing first keeps repeated calls from adding duplicate pairs for the same column.
		SubColNameList.Clear()
		SubColNameList.Add(New SubsColName("KodeJalan", "Kode Jalan"))
		SubColNameList.Add(New SubsColName("KodePerjalanan", "Kode Perjalanan"))
		SubColNameList.Add(New SubsColName("JumlahPenumpang", "Jumlah Penumpang"))
		SubColNameList.Add(New SubsColName("TotalPenjualan", "Total Penjualan"))
		SubColNameList.Add(New SubsColName("TitipanUangJKT", "Titipan Uang J K T"))
		SubColNameList.Add(New SubsColName("Catatan", "Catatan"))
		SubColNameList.Add(New SubsColName("UangBekal", "Uang Bekal"))
		SubColNameList.Add(New SubsColName("NoPlatKendaraan", "No Plat Kendaraan"))
		SubColNameList.Add(New SubsColName("Asal", "Asal"))
		SubColNameList.Add(New SubsColName("Tujuan", "Tujuan"))
		SubColNameList.Add(New SubsColName("Rute", "Rute"))
		SubColNameList.Add(New SubsColName("TanggalJalan", "Tanggal Jalan"))
		SubColNameList.Add(New SubsColName("Supir", "Supir"))
		SubColNameList.Add(New SubsColName("Kenek", "Kenek"))
		SubColNameList.Add(New SubsColName("CB", "C B"))
		SubColNameList.Add(New SubsColName("CO", "C O"))
		SubColNameList.Add(New SubsColName("MB", "M B"))
		SubColNameList.Add(New SubsColName("MO", "M O"))
	End Sub

	'Prepare sqltransaction
	Private SqlTransObj As SqlTrans
	''' <summary>
	''' Connection mode: each method opens a new connection from this string and disposes it before
	''' returning, so calls are independent of each other.
	''' </summary>
	Public Sub New(ByVal pConnectionString As String)
		ConnectionString = pConnectionString
	End Sub
	''' <summary>
	''' Transaction mode: SqlTransObj stays set, so every method takes the Else branches and reuses
	''' its SqlCmd, SqlCon and SqlTrn. It leaves those objects open for the owner of the SqlTrans to
	''' commit or roll back.
	''' </summary>
	Public Sub New(ByRef pSqlTransaction As SqlTrans)
		SqlTransObj = pSqlTransaction
	End Sub
	''' <summary>
	''' Key of the row being edited. BeginUpdate sets it, Update uses it in its WHERE clause, and
	''' after a successful Update it becomes the row's new key.
	''' </summary>
	Private pkKodeJalan As String = Nothing
	'Prepare index
	Private FHelper_SPJSA As String = "SELECT [KodeJalan], [KodePerjalanan], [JumlahPenumpang], [TotalPenjualan], [TitipanUangJKT], [Catatan], [UangBekal], [NoPlatKendaraan], [Asal], [Tujuan], [Rute], [TanggalJalan], [Supir], [Kenek], [CB], [CO], [MB], [MO] FROM [Helper_SPJ];"
	''' <summary>
	''' {0} receives the caller's filter text verbatim as the whole WHERE condition; for example,
	''' Filter "[Asal] = 'X'" gives "... FROM [Helper_SPJ] WHERE [Asal] = 'X';".
	''' </summary>
	Private FHelper_SPJSAF As String = "SELECT [KodeJalan], [KodePerjalanan], [JumlahPenumpang], [TotalPenjualan], [TitipanUangJKT], [Catatan], [UangBekal], [NoPlatKendaraan], [Asal], [Tujuan], [Rute], [TanggalJalan], [Supir], [Kenek], [CB], [CO], [MB], [MO] FROM [Helper_SPJ] WHERE {0};"
	''' <summary>
	''' {1} is the row limit and {0} the filter; String.Format(…, "1=1", 5) gives "SELECT TOP 5 ...
	''' WHERE 1=1;".
	''' </summary>
	Private FHelper_SPJSAFTOPN As String = "SELECT TOP {1} [KodeJalan], [KodePerjalanan], [JumlahPenumpang], [TotalPenjualan], [TitipanUangJKT], [Catatan], [UangBekal], [NoPlatKendaraan], [Asal], [Tujuan], [Rute], [TanggalJalan], [Supir], [Kenek], [CB], [CO], [MB], [MO] FROM [Helper_SPJ] WHERE {0};"
	''' <summary>
	''' The column list of every SELECT here keeps the same order, because AssignResult reads values
	''' by ordinal 0 to 17.
	''' </summary>
	Private FHelper_SPJSK As String = "SELECT [KodeJalan], [KodePerjalanan], [JumlahPenumpang], [TotalPenjualan], [TitipanUangJKT], [Catatan], [UangBekal], [NoPlatKendaraan], [Asal], [Tujuan], [Rute], [TanggalJalan], [Supir], [Kenek], [CB], [CO], [MB], [MO] FROM [Helper_SPJ] WHERE [KodeJalan] = @pKodeJalan;"
	''' <summary>
	''' The trailing SELECT re-reads the inserted row by its key, so Rows holds the row as the
	''' database stored it.
	''' </summary>
	Private FHelper_SPJI As String = "INSERT INTO [Helper_SPJ] ([KodeJalan], [KodePerjalanan], [JumlahPenumpang], [TotalPenjualan], [TitipanUangJKT], [Catatan], [UangBekal], [NoPlatKendaraan], [Asal], [Tujuan], [Rute], [TanggalJalan], [Supir], [Kenek], [CB], [CO], [MB], [MO]) VALUES (@pKodeJalan, @pKodePerjalanan, @pJumlahPenumpang, @pTotalPenjualan, @pTitipanUangJKT, @pCatatan, @pUangBekal, @pNoPlatKendaraan, @pAsal, @pTujuan, @pRute, @pTanggalJalan, @pSupir, @pKenek, @pCB, @pCO, @pMB, @pMO); SELECT [KodeJalan], [KodePerjalanan], [JumlahPenumpang], [TotalPenjualan], [TitipanUangJKT], [Catatan], [UangBekal], [NoPlatKendaraan], [Asal], [Tujuan], [Rute], [TanggalJalan], [Supir], [Kenek], [CB], [CO], [MB], [MO] FROM [Helper_SPJ] WHERE [KodeJalan] = @pKodeJalan;"
	''' <summary>
	''' The SELECT comes before the DELETE so that the reader returns the rows being removed; Rows
	''' then holds the deleted data.
	''' </summary>
	Private FHelper_SPJD As String = "SELECT [KodeJalan], [KodePerjalanan], [JumlahPenumpang], [TotalPenjualan], [TitipanUangJKT], [Catatan], [UangBekal], [NoPlatKendaraan], [Asal], [Tujuan], [Rute], [TanggalJalan], [Supir], [Kenek], [CB], [CO], [MB], [MO] FROM [Helper_SPJ] WHERE [KodeJalan] = @pKodeJalan; DELETE FROM [Helper_SPJ] WHERE [KodeJalan] = @pKodeJalan;"
	''' <summary>
	''' Same SELECT-then-DELETE order as the key version, with the caller's condition placed at both
	''' {0} positions so both statements match the same rows.
	''' </summary>
	Private FHelper_SPJDF As String = "SELECT [KodeJalan], [KodePerjalanan], [JumlahPenumpang], [TotalPenjualan], [TitipanUangJKT], [Catatan], [UangBekal], [NoPlatKendaraan], [Asal], [Tujuan], [Rute], [TanggalJalan], [Supir], [Kenek], [CB], [CO], [MB], [MO] FROM [Helper_SPJ] WHERE {0}; DELETE FROM [Helper_SPJ] WHERE {0};"
	''' <summary>
	''' Returns no result set, so AssignResult reads nothing and Rows ends up empty.
	''' </summary>
	Private FHelper_SPJT As String = "TRUNCATE TABLE [Helper_SPJ];"
	Private FHelper_SPJU As String = "UPDATE [Helper_SPJ] SET [KodeJalan] = @ppkKodeJalan, [KodePerjalanan] = @pKodePerjalanan, [JumlahPenumpang] = @pJumlahPenumpang, [TotalPenjualan] = @pTotalPenjualan, [TitipanUangJKT] = @pTitipanUangJKT, [Catatan] = @pCatatan, [UangBekal] = @pUangBekal, [NoPlatKendaraan] = @pNoPlatKendaraan, [Asal] = @pAsal, [Tujuan] = @pTujuan, [Rute] = @pRute, [TanggalJalan] = @pTanggalJalan, [Supir] = @pSupir, [Kenek] = @pKenek, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [KodeJalan] = @pkKodeJalan; SELECT [KodeJalan], [KodePerjalanan], [JumlahPenumpang], [TotalPenjualan], [TitipanUangJKT], [Catatan], [UangBekal], [NoPlatKendaraan], [Asal], [Tujuan], [Rute], [TanggalJalan], [Supir], [Kenek], [CB], [CO], [MB], [MO] FROM [Helper_SPJ] WHERE [KodeJalan] = @ppkKodeJalan;"
	''' <summary>
	''' The SELECT runs before the UPDATE, so Rows receives the matching rows as they were before
	''' {1} was applied.
	''' </summary>
	Private FHelper_SPJUF As String = "SELECT [KodeJalan], [KodePerjalanan], [JumlahPenumpang], [TotalPenjualan], [TitipanUangJKT], [Catatan], [UangBekal], [NoPlatKendaraan], [Asal], [Tujuan], [Rute], [TanggalJalan], [Supir], [Kenek], [CB], [CO], [MB], [MO] FROM [Helper_SPJ] WHERE {0}; UPDATE [Helper_SPJ] SET {1} WHERE {0};"

	'GetData
	Public Function GetData() As ExecutionResult
		' Reads the whole table into Rows. The result is EMPTY when there are no rows and SUCCESS
		' otherwise.
		Dim Result As New ExecutionResult
		Dim Cmd As SqlClient.SqlCommand = Nothing
		Dim Dr As SqlClient.SqlDataReader = Nothing
		' Connection.Open is called before the Try, so a failure to open the connection reaches
		' the caller as an exception instead of a FAILED result.
		If (SqlTransObj Is Nothing) Then
			Cmd = New SqlClient.SqlCommand
			Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			Cmd.CommandText = FHelper_SPJSA
			Cmd.Connection.Open()
		Else
			' The shared command keeps its connection and transaction; only its type, timeout and
			' text are replaced for this call.
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FHelper_SPJSA
		End If
		Try
			If SqlTransObj Is Nothing Then
				Dr = Cmd.ExecuteReader(CommandBehaviour)
			Else
				' The shared command may still hold parameters from an earlier call, so they are
				' cleared before running a statement that needs none.
				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			' AssignResult replaces Rows with the reader's rows and returns True when there is at
			' least one.
			Result.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			If Rows.Count = 0 Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		' Reached with an open reader only when an exception skipped the Close in the Try block;
		' on success, Dr is already Nothing here.
		If Dr IsNot Nothing Then Dr.Close()
		' Only the command and connection built by this call are disposed; the SqlTrans objects
		' belong to their owner.
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Dispose()
			Cmd.Dispose()
		End If
		' Stored even on failure, so callers can inspect the message through LastExecutionResult
		' afterwards.
		LastExecutionResult = Result
		Return Result
	End Function

	'GetDataByKey
	Public Function GetDataByKey(ByVal pKodeJalan As String) As ExecutionResult
		' Loads the row with the given KodeJalan into Rows: EMPTY when it does not exist, SUCCESS
		' when it does.
		Dim Result As New ExecutionResult
		Dim Cmd As SqlClient.SqlCommand = Nothing
		Dim Dr As SqlClient.SqlDataReader = Nothing
		If (SqlTransObj Is Nothing) Then
			Cmd = New SqlClient.SqlCommand
			Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			Cmd.CommandText = FHelper_SPJSK
			Cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FHelper_SPJSK
		End If
		Try
			If SqlTransObj Is Nothing Then
				' The key is sent as a VarChar parameter, not pasted into the SQL text.
				Cmd.Parameters.Add("@pKodeJalan", SqlDbType.VarChar)
				Cmd.Parameters(0).Value = pKodeJalan
				Dr = Cmd.ExecuteReader(CommandBehaviour)
			Else
				' Clearing the parameters before adding @pKodeJalan keeps it at index 0, which the
				' next line relies on.
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeJalan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = pKodeJalan
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			Result.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			If Rows.Count = 0 Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If Dr IsNot Nothing Then Dr.Close()
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Dispose()
			Cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function

	'GetDataFilter
	Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
		' Like GetData, but Filter is inserted as the WHERE condition; a filter with a syntax
		' error surfaces as a FAILED result with the server's message.
		Dim Result As New ExecutionResult
		Dim Cmd As SqlClient.SqlCommand = Nothing
		Dim Dr As SqlClient.SqlDataReader = Nothing
		If (SqlTransObj Is Nothing) Then
			Cmd = New SqlClient.SqlCommand
			Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			' Filter must be a complete SQL condition, since String.Format inserts it as text; no
			' parameters are added.
			Cmd.CommandText = String.Format(FHelper_SPJSAF, Filter)
			Cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FHelper_SPJSAF, Filter)
		End If
		Try
			If SqlTransObj Is Nothing Then
				Dr = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			Result.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			If Rows.Count = 0 Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If Dr IsNot Nothing Then Dr.Close()
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Dispose()
			Cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function

	'GetDataFilter with top n row
	Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
		' Same as GetDataFilter, but SQL Server returns at most NumberOfRows rows. With no ORDER
		' BY, which rows those are is not fixed.
		Dim Result As New ExecutionResult
		Dim Cmd As SqlClient.SqlCommand = Nothing
		Dim Dr As SqlClient.SqlDataReader = Nothing
		If (SqlTransObj Is Nothing) Then
			Cmd = New SqlClient.SqlCommand
			Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			' The arguments go in the order (Filter, NumberOfRows) to match {0} and {1} in the
			' template.
			Cmd.CommandText = String.Format(FHelper_SPJSAFTOPN, Filter, NumberOfRows)
			Cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FHelper_SPJSAFTOPN, Filter, NumberOfRows)
		End If
		Try
			If SqlTransObj Is Nothing Then
				Dr = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			Result.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			If Rows.Count = 0 Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If Dr IsNot Nothing Then Dr.Close()
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Dispose()
			Cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function

	'Insert
	Public Function Insert( _
				ByVal pKodeJalan As Object, _
				ByVal pKodePerjalanan As Object, _
				ByVal pJumlahPenumpang As Object, _
				ByVal pTotalPenjualan As Object, _
				ByVal pTitipanUangJKT As Object, _
				ByVal pCatatan As Object, _
				ByVal pUangBekal As Object, _
				ByVal pNoPlatKendaraan As Object, _
				ByVal pAsal As Object, _
				ByVal pTujuan As Object, _
				ByVal pRute As Object, _
				ByVal pTanggalJalan As Object, _
				ByVal pSupir As Object, _
				ByVal pKenek As Object, _
				ByVal pCB As Object, _
				ByVal pCO As Object, _
				ByVal pMB As Object, _
				ByVal pMO As Object _
				) As ExecutionResult

		' Inserts one row, then reads it back into Rows. The result is SUCCESS whenever no
		' exception occurs; IsHasResult shows whether the read-back found the row.
		Dim Result As New ExecutionResult
		Dim Cmd As SqlClient.SqlCommand = Nothing
		Dim Dr As SqlClient.SqlDataReader = Nothing
		If (SqlTransObj Is Nothing) Then
			Cmd = New SqlClient.SqlCommand
			Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			Cmd.CommandText = FHelper_SPJI
			Cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FHelper_SPJI
		End If
		Try
			If SqlTransObj Is Nothing Then
				Cmd.Parameters.Add("@pKodeJalan", SqlDbType.VarChar)
				' IIf maps a Nothing argument to DBNull.Value, so omitted fields are stored as
				' NULL; each index must match the order of the Add calls above.
				Cmd.Parameters(0).Value = IIf(pKodeJalan Is Nothing, DBNull.Value, pKodeJalan)
				Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
				Cmd.Parameters(1).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
				Cmd.Parameters.Add("@pJumlahPenumpang", SqlDbType.Int)
				Cmd.Parameters(2).Value = IIf(pJumlahPenumpang Is Nothing, DBNull.Value, pJumlahPenumpang)
				Cmd.Parameters.Add("@pTotalPenjualan", SqlDbType.Decimal)
				Cmd.Parameters(3).Value = IIf(pTotalPenjualan Is Nothing, DBNull.Value, pTotalPenjualan)
				Cmd.Parameters.Add("@pTitipanUangJKT", SqlDbType.Decimal)
				Cmd.Parameters(4).Value = IIf(pTitipanUangJKT Is Nothing, DBNull.Value, pTitipanUangJKT)
				Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
				Cmd.Parameters(5).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
				Cmd.Parameters.Add("@pUangBekal", SqlDbType.Decimal)
				Cmd.Parameters(6).Value = IIf(pUangBekal Is Nothing, DBNull.Value, pUangBekal)
				Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
				Cmd.Parameters(7).Value = IIf(pNoPlatKendaraan Is Nothing, DBNull.Value, pNoPlatKendaraan)
				Cmd.Parameters.Add("@pAsal", SqlDbType.VarChar)
				Cmd.Parameters(8).Value = IIf(pAsal Is Nothing, DBNull.Value, pAsal)
				Cmd.Parameters.Add("@pTujuan", SqlDbType.VarChar)
				Cmd.Parameters(9).Value = IIf(pTujuan Is Nothing, DBNull.Value, pTujuan)
				Cmd.Parameters.Add("@pRute", SqlDbType.VarChar)
				Cmd.Parameters(10).Value = IIf(pRute Is Nothing, DBNull.Value, pRute)
				Cmd.Parameters.Add("@pTanggalJalan", SqlDbType.DateTime)
				Cmd.Parameters(11).Value = IIf(pTanggalJalan Is Nothing, DBNull.Value, pTanggalJalan)
				Cmd.Parameters.Add("@pSupir", SqlDbType.VarChar)
				Cmd.Parameters(12).Value = IIf(pSupir Is Nothing, DBNull.Value, pSupir)
				Cmd.Parameters.Add("@pKenek", SqlDbType.VarChar)
				Cmd.Parameters(13).Value = IIf(pKenek Is Nothing, DBNull.Value, pKenek)
				Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
				Cmd.Parameters(14).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
				Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
				Cmd.Parameters(15).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
				Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
				Cmd.Parameters(16).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
				Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
				Cmd.Parameters(17).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
				Dr = Cmd.ExecuteReader(CommandBehaviour)
			Else
				' Same 18 parameters as the connection path, in the same order, added to the
				' shared command after clearing it.
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeJalan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeJalan Is Nothing, DBNull.Value, pKodeJalan)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
				SqlTransObj.SqlCmd.Parameters.Add("@pJumlahPenumpang", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pJumlahPenumpang Is Nothing, DBNull.Value, pJumlahPenumpang)
				SqlTransObj.SqlCmd.Parameters.Add("@pTotalPenjualan", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pTotalPenjualan Is Nothing, DBNull.Value, pTotalPenjualan)
				SqlTransObj.SqlCmd.Parameters.Add("@pTitipanUangJKT", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pTitipanUangJKT Is Nothing, DBNull.Value, pTitipanUangJKT)
				SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
				SqlTransObj.SqlCmd.Parameters.Add("@pUangBekal", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pUangBekal Is Nothing, DBNull.Value, pUangBekal)
				SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pNoPlatKendaraan Is Nothing, DBNull.Value, pNoPlatKendaraan)
				SqlTransObj.SqlCmd.Parameters.Add("@pAsal", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pAsal Is Nothing, DBNull.Value, pAsal)
				SqlTransObj.SqlCmd.Parameters.Add("@pTujuan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pTujuan Is Nothing, DBNull.Value, pTujuan)
				SqlTransObj.SqlCmd.Parameters.Add("@pRute", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pRute Is Nothing, DBNull.Value, pRute)
				SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJalan", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pTanggalJalan Is Nothing, DBNull.Value, pTanggalJalan)
				SqlTransObj.SqlCmd.Parameters.Add("@pSupir", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pSupir Is Nothing, DBNull.Value, pSupir)
				SqlTransObj.SqlCmd.Parameters.Add("@pKenek", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pKenek Is Nothing, DBNull.Value, pKenek)
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
				SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
				SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			' Rows now holds the stored version of the inserted row, picked up from the trailing
			' SELECT.
			Result.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			' Set without checking Rows, so an insert that succeeded but whose read-back found
			' nothing still reports SUCCESS.
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If Dr IsNot Nothing Then Dr.Close()
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Dispose()
			Cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function

	'DeleteByKey
	Public Function DeleteByKey(ByVal pKodeJalan As String) As ExecutionResult
		' Deletes the row with the given key. Rows receives the deleted row, so IsHasResult tells
		' whether anything matched.
		Dim Result As New ExecutionResult
		Dim Cmd As SqlClient.SqlCommand = Nothing
		Dim Dr As SqlClient.SqlDataReader = Nothing
		If (SqlTransObj Is Nothing) Then
			Cmd = New SqlClient.SqlCommand
			Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			Cmd.CommandText = FHelper_SPJD
			Cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FHelper_SPJD
		End If
		Try
			If SqlTransObj Is Nothing Then
				Cmd.Parameters.Add("@pKodeJalan", SqlDbType.VarChar)
				Cmd.Parameters(0).Value = pKodeJalan
				Dr = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeJalan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = pKodeJalan
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			' The reader's only result set is the SELECT, so Rows holds the rows as they were
			' before the DELETE removed them.
			Result.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If Dr IsNot Nothing Then Dr.Close()
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Dispose()
			Cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function

	'DeleteFilter
	Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
		' Deletes every row matching Filter. Rows gets those rows first, since the SELECT comes
		' before the DELETE in the same batch.
		Dim Result As New ExecutionResult
		Dim Cmd As SqlClient.SqlCommand = Nothing
		Dim Dr As SqlClient.SqlDataReader = Nothing
		If (SqlTransObj Is Nothing) Then
			Cmd = New SqlClient.SqlCommand
			Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			' Filter fills both {0} placeholders, so the SELECT and the DELETE test the same
			' condition.
			Cmd.CommandText = String.Format(FHelper_SPJDF, Filter)
			Cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FHelper_SPJDF, Filter)
		End If
		Try
			If SqlTransObj Is Nothing Then
				Dr = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			Result.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If Dr IsNot Nothing Then Dr.Close()
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Dispose()
			Cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function

	'Truncate
	Public Function Truncate() As ExecutionResult
		' Empties the whole table. Because TRUNCATE returns no rows, Rows is cleared and
		' IsHasResult is False even on success.
		Dim Result As New ExecutionResult
		Dim Cmd As SqlClient.SqlCommand = Nothing
		Dim Dr As SqlClient.SqlDataReader = Nothing
		If (SqlTransObj Is Nothing) Then
			Cmd = New SqlClient.SqlCommand
			Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			Cmd.CommandText = FHelper_SPJT
			Cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FHelper_SPJT
		End If
		Try
			If SqlTransObj Is Nothing Then
				Dr = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			' AssignResult is still called so that Rows does not keep rows from an earlier query
			' after the table is emptied.
			Result.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If Dr IsNot Nothing Then Dr.Close()
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Dispose()
			Cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function

	'BeginUpdate
	Public Function BeginUpdate(ByVal pKodeJalan As String) As ExecutionResult
		' The key is saved before the query runs, so it stays set for Update even if this lookup
		' fails or finds nothing.
		pkKodeJalan = pKodeJalan
		Dim Result As New ExecutionResult
		Dim Cmd As SqlClient.SqlCommand = Nothing
		Dim Dr As SqlClient.SqlDataReader = Nothing
		If (SqlTransObj Is Nothing) Then
			Cmd = New SqlClient.SqlCommand
			Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			Cmd.CommandText = FHelper_SPJSK
			Cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FHelper_SPJSK
		End If
		Try
			If SqlTransObj Is Nothing Then
				Cmd.Parameters.Add("@pKodeJalan", SqlDbType.VarChar)
				Cmd.Parameters(0).Value = pKodeJalan
				Dr = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeJalan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = pKodeJalan
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			' Rows is emptied and UpdateRow replaced, so nothing from an earlier call can leak
			' into the edit.
			Rows.Clear()
			UpdateRow = New Helper_SPJRow
			' Starts as EMPTY and becomes SUCCESS only once the loop reads a row, so a missing key
			' reports EMPTY.
			Result.Result = RESULTTYPE.EMPTY
			' Each row read overwrites UpdateRow; since the query matches on KodeJalan, UpdateRow
			' ends up holding the last matching row.
			While Dr.Read()
				UpdateRow.KodeJalan = Dr(0)
				UpdateRow.KodePerjalanan = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
				If Dr.IsDBNull(2) Then
					UpdateRow.JumlahPenumpang = 0
				Else
					UpdateRow.JumlahPenumpang = Dr(2)
				End If
				If Dr.IsDBNull(3) Then
					UpdateRow.TotalPenjualan = Nothing
				Else
					UpdateRow.TotalPenjualan = CDbl(Dr(3))
				End If
				If Dr.IsDBNull(4) Then
					UpdateRow.TitipanUangJKT = Nothing
				Else
					UpdateRow.TitipanUangJKT = CDbl(Dr(4))
				End If
				UpdateRow.Catatan = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
				If Dr.IsDBNull(6) Then
					UpdateRow.UangBekal = Nothing
				Else
					UpdateRow.UangBekal = CDbl(Dr(6))
				End If
				UpdateRow.NoPlatKendaraan = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
				UpdateRow.Asal = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
				UpdateRow.Tujuan = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
				UpdateRow.Rute = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
				UpdateRow.TanggalJalan = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
				UpdateRow.Supir = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
				UpdateRow.Kenek = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
				' CB and CO are copied without a DBNull check, so those columns must hold values
				' for this to succeed.
				UpdateRow.CB = Dr(14)
				UpdateRow.CO = Dr(15)
				UpdateRow.MB = IIf(Dr.IsDBNull(16), Nothing, Dr(16))
				UpdateRow.MO = IIf(Dr.IsDBNull(17), Nothing, Dr(17))
				Result.Result = RESULTTYPE.SUCCESS
			End While
			Dr.Close()
			Dr = Nothing
		Catch ex As Exception
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If Dr IsNot Nothing Then Dr.Close()
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Dispose()
			Cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function

	'Update
	Public Function Update() As ExecutionResult
		' In VB, comparing a String with = Nothing also matches an empty string. So with no key
		' set by BeginUpdate, or an empty one, a new ExecutionResult is returned, nothing runs,
		' and LastExecutionResult is left unchanged.
		If pkKodeJalan = Nothing Then
			Return New ExecutionResult
		End If
		Dim Result As New ExecutionResult
		Dim Cmd As SqlClient.SqlCommand = Nothing
		Dim Dr As SqlClient.SqlDataReader = Nothing
		If (SqlTransObj Is Nothing) Then
			Cmd = New SqlClient.SqlCommand
			Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			Cmd.CommandText = FHelper_SPJU
			Cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FHelper_SPJU
		End If
		Try
			If SqlTransObj Is Nothing Then
				' On the connection path, this refreshes Rows and LastExecutionResult with the
				' row's current values on a separate connection before the update. The transaction
				' path skips this step.
				GetDataByKey(pkKodeJalan)
				' Index 0 is the old key for the WHERE clause; index 1 is the value to write into
				' KodeJalan.
				Cmd.Parameters.Add("@pkKodeJalan", SqlDbType.VarChar)
				Cmd.Parameters(0).Value = pkKodeJalan
				Cmd.Parameters.Add("@ppkKodeJalan", SqlDbType.VarChar)
				' If UpdateRow.KodeJalan differs from pkKodeJalan, the row's key is changed. For
				' example, after BeginUpdate("A") with KodeJalan set to "B", the statement updates
				' row A to B and then selects row B.
				Cmd.Parameters(1).Value = UpdateRow.KodeJalan
				Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
				Cmd.Parameters(2).Value = IIf(UpdateRow.KodePerjalanan Is Nothing, DBNull.Value, UpdateRow.KodePerjalanan)
				Cmd.Parameters.Add("@pJumlahPenumpang", SqlDbType.Int)
				Cmd.Parameters(3).Value = IIf(CObj(UpdateRow.JumlahPenumpang) Is Nothing, DBNull.Value, UpdateRow.JumlahPenumpang)
				Cmd.Parameters.Add("@pTotalPenjualan", SqlDbType.Decimal)
				Cmd.Parameters(4).Value = IIf(UpdateRow.TotalPenjualan Is Nothing, DBNull.Value, UpdateRow.TotalPenjualan)
				Cmd.Parameters.Add("@pTitipanUangJKT", SqlDbType.Decimal)
				Cmd.Parameters(5).Value = IIf(UpdateRow.TitipanUangJKT Is Nothing, DBNull.Value, UpdateRow.TitipanUangJKT)
				Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
				Cmd.Parameters(6).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
				Cmd.Parameters.Add("@pUangBekal", SqlDbType.Decimal)
				Cmd.Parameters(7).Value = IIf(UpdateRow.UangBekal Is Nothing, DBNull.Value, UpdateRow.UangBekal)
				Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
				Cmd.Parameters(8).Value = IIf(UpdateRow.NoPlatKendaraan Is Nothing, DBNull.Value, UpdateRow.NoPlatKendaraan)
				Cmd.Parameters.Add("@pAsal", SqlDbType.VarChar)
				Cmd.Parameters(9).Value = IIf(UpdateRow.Asal Is Nothing, DBNull.Value, UpdateRow.Asal)
				Cmd.Parameters.Add("@pTujuan", SqlDbType.VarChar)
				Cmd.Parameters(10).Value = IIf(UpdateRow.Tujuan Is Nothing, DBNull.Value, UpdateRow.Tujuan)
				Cmd.Parameters.Add("@pRute", SqlDbType.VarChar)
				Cmd.Parameters(11).Value = IIf(UpdateRow.Rute Is Nothing, DBNull.Value, UpdateRow.Rute)
				Cmd.Parameters.Add("@pTanggalJalan", SqlDbType.DateTime)
				Cmd.Parameters(12).Value = IIf(UpdateRow.TanggalJalan Is Nothing, DBNull.Value, UpdateRow.TanggalJalan)
				Cmd.Parameters.Add("@pSupir", SqlDbType.VarChar)
				Cmd.Parameters(13).Value = IIf(UpdateRow.Supir Is Nothing, DBNull.Value, UpdateRow.Supir)
				Cmd.Parameters.Add("@pKenek", SqlDbType.VarChar)
				Cmd.Parameters(14).Value = IIf(UpdateRow.Kenek Is Nothing, DBNull.Value, UpdateRow.Kenek)
				Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
				' CB and CO are sent as they are, without mapping Nothing to DBNull, matching how
				' they are read without a null check.
				Cmd.Parameters(15).Value = UpdateRow.CB
				Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
				Cmd.Parameters(16).Value = UpdateRow.CO
				Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
				Cmd.Parameters(17).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
				Cmd.Parameters(18).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				Dr = Cmd.ExecuteReader(CommandBehaviour)
			Else
				' The same 19 parameters as the connection path, in the same order; the
				' transaction path has no pre-read with GetDataByKey.
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pkKodeJalan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeJalan
				SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeJalan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeJalan
				SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.KodePerjalanan Is Nothing, DBNull.Value, UpdateRow.KodePerjalanan)
				SqlTransObj.SqlCmd.Parameters.Add("@pJumlahPenumpang", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(3).Value = IIf(CObj(UpdateRow.JumlahPenumpang) Is Nothing, DBNull.Value, UpdateRow.JumlahPenumpang)
				SqlTransObj.SqlCmd.Parameters.Add("@pTotalPenjualan", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.TotalPenjualan Is Nothing, DBNull.Value, UpdateRow.TotalPenjualan)
				SqlTransObj.SqlCmd.Parameters.Add("@pTitipanUangJKT", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.TitipanUangJKT Is Nothing, DBNull.Value, UpdateRow.TitipanUangJKT)
				SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
				SqlTransObj.SqlCmd.Parameters.Add("@pUangBekal", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.UangBekal Is Nothing, DBNull.Value, UpdateRow.UangBekal)
				SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.NoPlatKendaraan Is Nothing, DBNull.Value, UpdateRow.NoPlatKendaraan)
				SqlTransObj.SqlCmd.Parameters.Add("@pAsal", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.Asal Is Nothing, DBNull.Value, UpdateRow.Asal)
				SqlTransObj.SqlCmd.Parameters.Add("@pTujuan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.Tujuan Is Nothing, DBNull.Value, UpdateRow.Tujuan)
				SqlTransObj.SqlCmd.Parameters.Add("@pRute", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.Rute Is Nothing, DBNull.Value, UpdateRow.Rute)
				SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJalan", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.TanggalJalan Is Nothing, DBNull.Value, UpdateRow.TanggalJalan)
				SqlTransObj.SqlCmd.Parameters.Add("@pSupir", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.Supir Is Nothing, DBNull.Value, UpdateRow.Supir)
				SqlTransObj.SqlCmd.Parameters.Add("@pKenek", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.Kenek Is Nothing, DBNull.Value, UpdateRow.Kenek)
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(15).Value = UpdateRow.CB
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(16).Value = UpdateRow.CO
				SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(17).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(18).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			' Rows receives the row selected by the new key, showing its state after the update.
			Result.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			Result.Result = RESULTTYPE.SUCCESS
			' The new key is kept so that a second Update after further edits to UpdateRow targets
			' the same row; for example, after "A" becomes "B", the next WHERE uses "B".
			pkKodeJalan = UpdateRow.KodeJalan
		Catch ex As Exception
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If Dr IsNot Nothing Then Dr.Close()
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Dispose()
			Cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function

	'UpdateFilter
	Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
		' Runs a free-form UPDATE: SetValues fills the SET clause and Filter the WHERE clause. For
		' example, ("[Asal] = 'X'", "[Catatan] = 'Y'") sets Catatan on every matching row.
		Dim Result As New ExecutionResult
		Dim Cmd As SqlClient.SqlCommand = Nothing
		Dim Dr As SqlClient.SqlDataReader = Nothing
		If (SqlTransObj Is Nothing) Then
			Cmd = New SqlClient.SqlCommand
			Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			' The argument order (Filter, SetValues) must match {0} for WHERE and {1} for SET in
			' the template.
			Cmd.CommandText = String.Format(FHelper_SPJUF, Filter, SetValues)
			Cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FHelper_SPJUF, Filter, SetValues)
		End If
		Try
			If SqlTransObj Is Nothing Then
				Dr = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			' Rows holds the matching rows as they were before the change, because the SELECT runs
			' first in the batch.
			Result.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If Dr IsNot Nothing Then Dr.Close()
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Dispose()
			Cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function

	'BulkInsert
	Public Function BulkInsert() As ExecutionResult
		' Sends every queued InsertRow entry to the table in one SqlBulkCopy operation. Rows and
		' the trailing-SELECT pattern are not used here.
		Dim Result As New ExecutionResult
		Try
			' The columns are untyped and named after the table's columns. With no ColumnMappings
			' set, SqlBulkCopy maps by position, so this order must match the table's column
			' order.
			Dim dt As New DataTable("Helper_SPJ")
			dt.Columns.Add("KodeJalan")
			dt.Columns.Add("KodePerjalanan")
			dt.Columns.Add("JumlahPenumpang")
			dt.Columns.Add("TotalPenjualan")
			dt.Columns.Add("TitipanUangJKT")
			dt.Columns.Add("Catatan")
			dt.Columns.Add("UangBekal")
			dt.Columns.Add("NoPlatKendaraan")
			dt.Columns.Add("Asal")
			dt.Columns.Add("Tujuan")
			dt.Columns.Add("Rute")
			dt.Columns.Add("TanggalJalan")
			dt.Columns.Add("Supir")
			dt.Columns.Add("Kenek")
			dt.Columns.Add("CB")
			dt.Columns.Add("CO")
			dt.Columns.Add("MB")
			dt.Columns.Add("MO")
			' Each row.RowArray must list its values in the same order as the columns above, since
			' DataRowCollection.Add assigns them by position.
			For Each row As Helper_SPJRow In InsertRow
				dt.Rows.Add(row.RowArray)
			Next
			If (SqlTransObj Is Nothing) Then
				Using Conn As New SqlClient.SqlConnection(ConnectionString)
					Conn.Open()
					' In connection mode, the Using block opens and disposes a dedicated
					' connection, so nothing stays open after the copy.
					Using bulkCopy As New SqlClient.SqlBulkCopy(Conn)
						bulkCopy.DestinationTableName = "Helper_SPJ"
						bulkCopy.WriteToServer(dt)
					End Using
					dt.Dispose()
					Result.Result = RESULTTYPE.SUCCESS
				End Using
			Else
				' Passing the SqlTrans connection and transaction makes the copied rows part of
				' that transaction, so they are committed or rolled back with it.
				Using bulkCopy As New SqlClient.SqlBulkCopy(SqlTransObj.SqlCon, SqlClient.SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
					bulkCopy.DestinationTableName = "Helper_SPJ"
					bulkCopy.WriteToServer(dt)
				End Using
				dt.Dispose()
				Result.Result = RESULTTYPE.SUCCESS
			End If
			' Reached only when WriteToServer did not throw; after a failure the queue is kept.
			InsertRow.Clear()
		Catch ex As Exception
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		LastExecutionResult = Result
		Return Result
	End Function

	'IsKeyAvailable
	Public Function IsKeyAvailable(ByVal pKodeJalan As String) As Boolean
		' Returns True when a row with this KodeJalan already exists, based on the IsHasResult of
		' the lookup.
		Try
			' GetDataByKey catches its own exceptions, so a failed lookup comes back as a result,
			' not a throw. The call also replaces Rows and LastExecutionResult.
			If GetDataByKey(pKodeJalan).IsHasResult Then
				Return True
			End If
			Return False
		Catch ex As Exception
			Throw
		End Try
	End Function

	'AssignResult
	Public Function AssignResult(ByVal Dr As SqlClient.SqlDataReader) As Boolean
		' Cleared first so that an empty result set leaves Rows empty rather than holding rows
		' from an earlier call.
		Rows.Clear()
		' Only the reader's first result set is read. This is why each batch puts its SELECT where
		' this loop will see it.
		While Dr.Read()
			Dim row As New Helper_SPJRow
			' KodeJalan is read without a DBNull check, since it is the key every query filters
			' on.
			row.KodeJalan = Dr(0)
			row.KodePerjalanan = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
			' A NULL JumlahPenumpang becomes 0, not Nothing, so a NULL and a stored 0 look the
			' same after loading.
			If Dr.IsDBNull(2) Then
				row.JumlahPenumpang = 0
			Else
				row.JumlahPenumpang = Dr(2)
			End If
			If Dr.IsDBNull(3) Then
				row.TotalPenjualan = Nothing
			Else
				' CDbl converts the SQL decimal to Double; the typed DataTable column for this
				' field is Decimal.
				row.TotalPenjualan = CDbl(Dr(3))
			End If
			If Dr.IsDBNull(4) Then
				row.TitipanUangJKT = Nothing
			Else
				row.TitipanUangJKT = CDbl(Dr(4))
			End If
			row.Catatan = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
			If Dr.IsDBNull(6) Then
				row.UangBekal = Nothing
			Else
				row.UangBekal = CDbl(Dr(6))
			End If
			row.NoPlatKendaraan = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
			row.Asal = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
			row.Tujuan = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
			row.Rute = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
			row.TanggalJalan = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
			row.Supir = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
			row.Kenek = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
			' As in BeginUpdate, CB and CO are copied without a DBNull check.
			row.CB = Dr(14)
			row.CO = Dr(15)
			row.MB = IIf(Dr.IsDBNull(16), Nothing, Dr(16))
			row.MO = IIf(Dr.IsDBNull(17), Nothing, Dr(17))
			Rows.Add(row)
		End While
		' True when at least one row was read; for example, two matching rows give Rows.Count = 2
		' and True, and no rows give False.
		If Rows.Count > 0 Then
			Return True
		Else
			Return False
		End If
	End Function

End Class
