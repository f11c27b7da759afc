Imports System.Data.SqlClient

''' <summary>
''' Reads and writes rows of the SQL Server table Process_DailyWork_Desc, keyed by KodePekerjaan,
''' and keeps the most recently fetched rows in Rows. Every data method follows one path: it uses
''' either a private connection built from ConnectionString or the shared command of the SqlTrans
''' given to the second constructor, runs a fixed or formatted SQL batch, copies the first result
''' set into Rows through AssignResult, and stores its outcome in LastExecutionResult. The write
''' batches echo rows back: the insert and single-row update select the row after changing it, while
''' the delete and filtered-update batches select matching rows before changing them. A single-row
''' update takes two calls: BeginUpdate records the key and loads UpdateRow, the caller edits
''' UpdateRow, and then Update writes it back. Rows queued in InsertRow are sent in one SqlBulkCopy
''' by BulkInsert.
''' </summary>
Public Class Process_DailyWork_Desc
	''' <summary>
	''' Used only when no SqlTrans was supplied; the transaction constructor leaves it empty,
	''' because that path never opens its own connection.
	''' </summary>
	Public ConnectionString As String = ""
	''' <summary>
	''' Applied only to readers on the private connection. With the default CloseConnection, closing
	''' the reader also closes the connection, which the method then disposes. Transaction-path
	''' readers are opened without it so the shared connection stays open.
	''' </summary>
	Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
	''' <summary>
	''' Replaced at the end of every data method with the same object that method returns. The one
	''' exception is Update's early exit when no key was recorded.
	''' </summary>
	Public LastExecutionResult As ExecutionResult = New ExecutionResult()
	''' <summary>
	''' Cleared and refilled by AssignResult on each query, so it holds only the first result set of
	''' the most recent call. BeginUpdate clears it without refilling it.
	''' </summary>
	Public Rows As List(Of Process_DailyWork_DescRow) = New List(Of Process_DailyWork_DescRow)
	''' <summary>
	''' Working copy for the BeginUpdate/Update pair: BeginUpdate loads the stored values here, the
	''' caller edits its fields, and Update sends all ten of them as parameters.
	''' </summary>
	Public UpdateRow As Process_DailyWork_DescRow = New Process_DailyWork_DescRow()
	''' <summary>
	''' Rows queued for BulkInsert. The list is emptied only after a bulk copy completes without
	''' throwing, so after a failure the same rows are still queued.
	''' </summary>
	Public InsertRow As List(Of Process_DailyWork_DescRow) = New List(Of Process_DailyWork_DescRow)
	''' <summary>
	''' Pairs of column name and caption, rebuilt by PrepareNewColName each time the DataTable
	''' property is read.
	''' </summary>
	Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)
	''' <summary>
	''' When set, every query method reuses this object's SqlCmd, and BulkInsert uses its connection
	''' and transaction, instead of opening a connection of its own.
	''' </summary>
	Private SqlTransObj As SqlTrans
	
	' the columns dataset that can be accessed without having to re-query the database
	Public ReadOnly Property Row() As Process_DailyWork_DescRow
		Get
			' Precondition: Rows must be non-empty. On an empty list the indexer throws
			' ArgumentOutOfRangeException, so check RowCount or an EMPTY result first.
			Return rows(0)
		End Get 
	End Property
	
	Public ReadOnly Property RowCount() As Integer
		Get
			' Counts the rows kept from the last fetch, not the rows in the table.
			Return Me.rows.Count
		End Get
	End Property
		
	Public ReadOnly Property Process_DailyWork_DescDataTable As DataTable
	Get
			' Builds a new table on every read, so edits to the returned table don't flow back
			' into Rows. The ten columns are added in the same order the array below fills them.
			Dim dtb As DataTable = New DataTable("Process_DailyWork_Desc")
			dtb.Columns.Add("KodePekerjaan", GetType(String))
			dtb.Columns.Add("KodeKerjaHarian", GetType(String))
			dtb.Columns.Add("UraianPekerjaan", GetType(String))
			dtb.Columns.Add("Sparepart", GetType(String))
			dtb.Columns.Add("Durasi", GetType(DateTime))
			dtb.Columns.Add("Keterangan", GetType(String))
			dtb.Columns.Add("CB", GetType(String))
			dtb.Columns.Add("CO", GetType(DateTime))
			dtb.Columns.Add("MB", GetType(String))
			dtb.Columns.Add("MO", GetType(DateTime))
			For Each rdr as Process_DailyWork_DescRow in rows
					' A ten-slot array (indices 0 to 9) whose positions must line up with the
					' column order added above.
					Dim drw(9) As Object
					drw(0) = rdr.KodePekerjaan
					drw(1) = rdr.KodeKerjaHarian
					drw(2) = rdr.UraianPekerjaan
					drw(3) = rdr.Sparepart
					drw(4) = rdr.Durasi
					drw(5) = rdr.Keterangan
					drw(6) = rdr.CB
					drw(7) = rdr.CO
					drw(8) = rdr.MB
					drw(9) = rdr.MO
					dtb.Rows.Add(drw)
			Next
			' Rebuilds the caption list just before it's used. The table and the list are handed
			' to Common.ReplaceColumnName, and its return value is what callers receive.
			PrepareNewColName()
			Return Common.ReplaceColumnName(dtb, SubColNameList)
		End Get
	End Property
	
	''' <summary>
	''' Clears first so that repeated calls leave exactly ten pairs instead of accumulating
	''' duplicates. Each pair maps a column name to its caption, e.g. KodeKerjaHarian to "Kode Kerja
	''' Harian".
	''' </summary>
	Public Sub PrepareNewColName()
		SubColNameList.Clear()
		SubColNameList.Add(New SubsColName("KodePekerjaan", "Kode Pekerjaan"))
		SubColNameList.Add(New SubsColName("KodeKerjaHarian", "Kode Kerja Harian"))
		SubColNameList.Add(New SubsColName("UraianPekerjaan", "Uraian Pekerjaan"))
		SubColNameList.Add(New SubsColName("Sparepart", "Sparepart"))
		SubColNameList.Add(New SubsColName("Durasi", "Durasi"))
		SubColNameList.Add(New SubsColName("Keterangan", "Keterangan"))
		SubColNameList.Add(New SubsColName("CB", "C B"))
		SubColNameList.Add(New SubsColName("CO", "C O"))
		SubColNameList.Add(New SubsColName("MB", "M B"))
		SubColNameList.Add(New SubsColName("MO", "M O"))
	End Sub
	
	'Default constructor
	Public Sub New(pConnectionString As String)
		ConnectionString = pConnectionString
	End Sub	
	
	'Transaction constructor
	Public Sub New(ByRef pSqlTransaction As SqlTrans)
		' Keeps a reference to the caller's SqlTrans. The class never disposes, commits or rolls
		' back its connection or transaction, so those stay with the caller.
		SqlTransObj = pSqlTransaction
	End Sub	
	
	''' <summary>
	''' Loads every row of the table into Rows. The result is EMPTY when no row came back, SUCCESS
	''' otherwise, and FAILED with MessageException when the query throws.
	''' </summary>
	Public Function GetData() As ExecutionResult
		Dim Result As ExecutionResult = New ExecutionResult()
		
		Dim SqlCmd As SqlCommand = Nothing
		Dim DtReader As SqlDataReader = Nothing
		
		' The connection is opened here, outside the Try, so a failure to open reaches the caller
		' as an exception rather than as a FAILED result. The same layout is used in every query
		' method.
		If SqlTransObj is Nothing Then
			SqlCmd = New SqlCommand()		
			SqlCmd.Connection = New SqlConnection(ConnectionString)
			SqlCmd.CommandType = CommandType.Text
			SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlCmd.CommandText = FProcess_DailyWork_DescSA
			SqlCmd.Connection.Open()
		Else
			' Transaction path: the shared command is reprogrammed in place, which overwrites
			' whatever text it ran before.
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FProcess_DailyWork_DescSA
		End If
		
		Try
			If SqlTransObj Is Nothing Then
				DtReader = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				' The shared command still carries parameters from the previous call on the same
				' SqlTrans. Clearing them keeps stale values out of this statement.
				SqlTransObj.SqlCmd.Parameters.Clear()
				' Called without CloseConnection so that closing this reader leaves the shared
				' connection open for the next statement in the transaction.
				DtReader = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' IsHasResult comes from AssignResult, which also replaces Rows.
			Result.IsHasResult = AssignResult(DtReader)
			DtReader.Close()
			DtReader = Nothing 
			' This is the same count AssignResult tested, so EMPTY always goes together with
			' IsHasResult being False.
			If rows.Count = 0 Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch  ex as Exception
			' The reader is closed so the connection or shared command can be reused. The message
			' is kept in the result, and the exception isn't rethrown.
			If DtReader IsNot Nothing Then DtReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		
		' Only the private connection and command are disposed; the shared SqlTrans objects stay
		' alive for the caller.
		If SqlTransObj Is Nothing Then
			SqlCmd.Connection.Dispose()
			SqlCmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function 
	
	''' <summary>
	''' Fetches the rows whose KodePekerjaan equals the given value. The value is bound as a VarChar
	''' parameter rather than written into the SQL text. The EMPTY, SUCCESS and FAILED rules are the
	''' same as in GetData.
	''' </summary>
	Public Function GetDataByKey(pKodePekerjaan As String) As ExecutionResult
		Dim Result As ExecutionResult = New ExecutionResult()
		
		Dim SqlCmd As SqlCommand = Nothing
		Dim DtReader As SqlDataReader = Nothing
		
		If SqlTransObj is Nothing Then
			SqlCmd = new SqlCommand()		
			SqlCmd.Connection = New SqlConnection(ConnectionString)
			SqlCmd.CommandType = CommandType.Text
			SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlCmd.CommandText = FProcess_DailyWork_DescSK
			SqlCmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FProcess_DailyWork_DescSK
		End If
		
		Try
			If SqlTransObj Is Nothing Then
				SqlCmd.Parameters.Add("@pKodePekerjaan", SqlDbType.VarChar).Value = pKodePekerjaan
				DtReader = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pKodePekerjaan", SqlDbType.VarChar).Value = pKodePekerjaan
				DtReader = SqlTransObj.SqlCmd.ExecuteReader
			End If
			Result.IsHasResult = AssignResult(DtReader)
			DtReader.Close()
			DtReader = Nothing 
			If rows.Count = 0 Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch  ex as Exception
			If DtReader IsNot Nothing Then DtReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		
		If SqlTransObj Is Nothing Then
			SqlCmd.Connection.Dispose()
			SqlCmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function 
	
	''' <summary>
	''' Filter is placed verbatim after WHERE by String.Format, so it must be a complete SQL
	''' predicate with its own quoting. For example, "[Sparepart] IS NULL" yields "... FROM
	''' [Process_DailyWork_Desc] WHERE [Sparepart] IS NULL;". No parameters are bound.
	''' </summary>
	Public Function GetDataFilter(Filter As String) As ExecutionResult
		Dim Result As ExecutionResult = New ExecutionResult()
		
		Dim SqlCmd As SqlCommand = Nothing
		Dim DtReader As SqlDataReader = Nothing
		
		If SqlTransObj is Nothing Then
			SqlCmd = New SqlCommand()		
			SqlCmd.Connection = New SqlConnection(ConnectionString)
			SqlCmd.CommandType = CommandType.Text
			SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlCmd.CommandText = String.Format(FProcess_DailyWork_DescSAF, Filter)
			SqlCmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.text 
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DailyWork_DescSAF, Filter)
		End If
		
		Try
			If SqlTransObj Is Nothing Then
				DtReader = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				DtReader = SqlTransObj.SqlCmd.ExecuteReader
			End If 
			Result.IsHasResult = AssignResult(DtReader)
			DtReader.Close()
			DtReader = Nothing
			If rows.Count = 0 Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch  ex as Exception
			If DtReader IsNot Nothing Then DtReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		
		If SqlTransObj Is Nothing Then
			SqlCmd.Connection.Dispose()
			SqlCmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function
	
	''' <summary>
	''' Filter fills {0} and NumberOfRows fills {1}, so ("1 = 1", 5) produces "SELECT TOP 5 ...
	''' WHERE 1 = 1;". The template has no ORDER BY, so SQL Server doesn't promise which five rows
	''' come back.
	''' </summary>
	Public Function GetDataFilterTopN(Filter As String, NumberOfRows As Integer) As ExecutionResult
		Dim Result As ExecutionResult = New ExecutionResult()
		
		Dim SqlCmd As SqlCommand = Nothing
		Dim DtReader As SqlDataReader = Nothing
		
		If SqlTransObj is Nothing Then
			SqlCmd = new SqlCommand()		
			SqlCmd.Connection = New SqlConnection(ConnectionString)
			SqlCmd.CommandType = CommandType.Text
			SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlCmd.CommandText = String.Format(FProcess_DailyWork_DescSAFTOPN, Filter, NumberOfRows)
			SqlCmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DailyWork_DescSAFTOPN, Filter, NumberOfRows)
		End If
		
		Try
			If SqlTransObj Is Nothing Then
				DtReader = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				DtReader = SqlTransObj.SqlCmd.ExecuteReader
			End If 
			Result.IsHasResult = AssignResult(DtReader)
			DtReader.Close()
			DtReader = Nothing
			If rows.Count = 0 Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If 
		Catch  ex as Exception
			If DtReader IsNot Nothing Then DtReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		
		If SqlTransObj Is Nothing Then
			SqlCmd.Connection.Dispose()
			SqlCmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function
	
	''' <summary>
	''' The parameters are typed Object so callers can pass Nothing for any column. Each Nothing is
	''' sent as DBNull.Value and becomes a NULL. Durasi, CO and MO are bound as DateTime, the rest
	''' as VarChar.
	''' </summary>
	Public Function Insert(pKodePekerjaan As Object, pKodeKerjaHarian As Object, pUraianPekerjaan As Object, pSparepart As Object, pDurasi As Object, pKeterangan As Object, pCB As Object, pCO As Object, pMB As Object, pMO As Object) As ExecutionResult
		Dim Result As ExecutionResult = New ExecutionResult()
		
		Dim SqlCmd As SqlCommand = Nothing
		Dim DtReader As SqlDataReader = Nothing
		
		If Me.SqlTransObj is Nothing Then
			SqlCmd = new SqlCommand()		
			SqlCmd.Connection = New SqlConnection(Me.ConnectionString)
			SqlCmd.CommandType = CommandType.Text
			SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlCmd.CommandText = FProcess_DailyWork_DescI
			SqlCmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FProcess_DailyWork_DescI
		End If
		
		Try
			If Me.SqlTransObj Is Nothing Then
				' IIf evaluates both branches, which does no harm here because neither branch has
				' side effects.
				SqlCmd.Parameters.Add("@pKodePekerjaan", SqlDbType.VarChar).Value = IIf(pKodePekerjaan Is Nothing, DBNull.Value, pKodePekerjaan)
				SqlCmd.Parameters.Add("@pKodeKerjaHarian", SqlDbType.VarChar).Value = IIf(pKodeKerjaHarian Is Nothing, DBNull.Value, pKodeKerjaHarian)
				SqlCmd.Parameters.Add("@pUraianPekerjaan", SqlDbType.VarChar).Value = IIf(pUraianPekerjaan Is Nothing, DBNull.Value, pUraianPekerjaan)
				SqlCmd.Parameters.Add("@pSparepart", SqlDbType.VarChar).Value = IIf(pSparepart Is Nothing, DBNull.Value, pSparepart)
				SqlCmd.Parameters.Add("@pDurasi", SqlDbType.DateTime).Value = IIf(pDurasi Is Nothing, DBNull.Value, pDurasi)
				SqlCmd.Parameters.Add("@pKeterangan", SqlDbType.VarChar).Value = IIf(pKeterangan Is Nothing, DBNull.Value, pKeterangan)
				SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
				SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
				SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
				SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
				' The batch inserts and then selects by the same key, so on success Rows holds the
				' row(s) for that key as read back from the table.
				DtReader = SqlCmd.ExecuteReader(Me.CommandBehaviour)
			Else
				Me.SqlTransObj.SqlCmd.Parameters.Clear()
				Me.SqlTransObj.SqlCmd.Parameters.Add("@pKodePekerjaan", SqlDbType.VarChar).Value = IIf(pKodePekerjaan Is Nothing, DBNull.Value, pKodePekerjaan)
				Me.SqlTransObj.SqlCmd.Parameters.Add("@pKodeKerjaHarian", SqlDbType.VarChar).Value = IIf(pKodeKerjaHarian Is Nothing, DBNull.Value, pKodeKerjaHarian)
				Me.SqlTransObj.SqlCmd.Parameters.Add("@pUraianPekerjaan", SqlDbType.VarChar).Value = IIf(pUraianPekerjaan Is Nothing, DBNull.Value, pUraianPekerjaan)
				Me.SqlTransObj.SqlCmd.Parameters.Add("@pSparepart", SqlDbType.VarChar).Value = IIf(pSparepart Is Nothing, DBNull.Value, pSparepart)
				Me.SqlTransObj.SqlCmd.Parameters.Add("@pDurasi", SqlDbType.DateTime).Value = IIf(pDurasi Is Nothing, DBNull.Value, pDurasi)
				Me.SqlTransObj.SqlCmd.Parameters.Add("@pKeterangan", SqlDbType.VarChar).Value = IIf(pKeterangan Is Nothing, DBNull.Value, pKeterangan)
				Me.SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
				Me.SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
				Me.SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
				Me.SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
				DtReader = Me.SqlTransObj.SqlCmd.ExecuteReader
			End If	
			Result.IsHasResult = AssignResult(DtReader)
			DtReader.Close()
			DtReader = Nothing 	
			' SUCCESS is set whenever nothing throws, even if the read-back returned no rows.
			' IsHasResult tells whether it did.
			Result.Result = RESULTTYPE.SUCCESS 
		Catch  ex as Exception
			If DtReader IsNot Nothing Then DtReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		
		If Me.SqlTransObj Is Nothing Then
			SqlCmd.Connection.Dispose()
			SqlCmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function
	
	''' <summary>
	''' The batch selects the matching rows before deleting them. Rows therefore ends up holding the
	''' removed rows, and IsHasResult says whether any matched. The result is SUCCESS even when
	''' nothing matched.
	''' </summary>
	Public Function DeleteByKey(pKodePekerjaan As String) As ExecutionResult
		Dim Result As ExecutionResult = New ExecutionResult()
		
		Dim SqlCmd As SqlCommand = Nothing
		Dim DtReader As SqlDataReader = Nothing
		
		If Me.SqlTransObj is Nothing Then
			SqlCmd = new SqlCommand()		
			SqlCmd.Connection = New SqlConnection(Me.ConnectionString)
			SqlCmd.CommandType = CommandType.Text
			SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlCmd.CommandText = FProcess_DailyWork_DescD
			SqlCmd.Connection.Open()
		Else
			Me.SqlTransObj.SqlCmd.CommandType = CommandType.Text
			Me.SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			Me.SqlTransObj.SqlCmd.CommandText = FProcess_DailyWork_DescD
		End If
		
		Try
			If Me.SqlTransObj Is Nothing Then
				SqlCmd.Parameters.Add("@pKodePekerjaan", SqlDbType.VarChar).Value = pKodePekerjaan
				DtReader = SqlCmd.ExecuteReader(Me.CommandBehaviour)
			Else
				Me.SqlTransObj.SqlCmd.Parameters.Clear()
				Me.SqlTransObj.SqlCmd.Parameters.Add("@pKodePekerjaan", SqlDbType.VarChar).Value = pKodePekerjaan
				DtReader = Me.SqlTransObj.SqlCmd.ExecuteReader
			End If
			Result.IsHasResult = AssignResult(DtReader)
			' Closing the reader drains the rest of the batch, which lets the DELETE that follows
			' the SELECT finish before success is reported.
			DtReader.Close()
			DtReader = Nothing 
			Result.Result = RESULTTYPE.SUCCESS
		Catch  ex as Exception
			If DtReader IsNot Nothing Then DtReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		
		If Me.SqlTransObj Is Nothing Then
			SqlCmd.Connection.Dispose()
			SqlCmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function
	
	''' <summary>
	''' Filter is substituted into both WHERE clauses, so the SELECT and the DELETE apply the same
	''' predicate. Rows receives the deleted rows as they were before removal.
	''' </summary>
	Public Function DeleteFilter(Filter As String) As ExecutionResult
		Dim Result As ExecutionResult = New ExecutionResult()
		
		Dim SqlCmd As SqlCommand = Nothing
		Dim DtReader As SqlDataReader = Nothing
		
		If Me.SqlTransObj Is Nothing Then
			SqlCmd = New SqlCommand()		
			SqlCmd.Connection = New SqlConnection(Me.ConnectionString)
			SqlCmd.CommandType = CommandType.Text
			SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlCmd.CommandText = String.Format(FProcess_DailyWork_DescDF, Filter)
			SqlCmd.Connection.Open()
		Else
			Me.SqlTransObj.SqlCmd.CommandType = CommandType.text 
			Me.SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			Me.SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DailyWork_DescDF, Filter)
		End If
  
		Try
			If Me.SqlTransObj Is Nothing Then
				DtReader = SqlCmd.ExecuteReader(Me.CommandBehaviour)
			Else
				Me.SqlTransObj.SqlCmd.Parameters.Clear()
				DtReader = Me.SqlTransObj.SqlCmd.ExecuteReader
			End If 
			Result.IsHasResult = AssignResult(DtReader)
			DtReader.Close()
			DtReader = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch  ex as Exception
			If DtReader IsNot Nothing Then DtReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		
		If Me.SqlTransObj Is Nothing Then
			SqlCmd.Connection.Dispose()
			SqlCmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function
	
	''' <summary>
	''' TRUNCATE TABLE returns no result set, so AssignResult empties Rows and reports False. The
	''' outcome is SUCCESS unless the statement throws.
	''' </summary>
	Public Function Truncate() As ExecutionResult
	
		Dim Result As ExecutionResult = New ExecutionResult()
		
		Dim SqlCmd As SqlCommand = Nothing
		Dim DtReader As SqlDataReader = Nothing
		
		If Me.SqlTransObj Is Nothing Then
			SqlCmd = New SqlCommand()		
			SqlCmd.Connection = New SqlConnection(Me.ConnectionString)
			SqlCmd.CommandType = CommandType.Text
			SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlCmd.CommandText = FProcess_DailyWork_DescT
			SqlCmd.Connection.Open()
		Else
			Me.SqlTransObj.SqlCmd.CommandType = CommandType.Text
			Me.SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			Me.SqlTransObj.SqlCmd.CommandText = FProcess_DailyWork_DescT
		End If

		Try
			If Me.SqlTransObj Is Nothing Then
				DtReader = SqlCmd.ExecuteReader(Me.CommandBehaviour)
			Else
				Me.SqlTransObj.SqlCmd.Parameters.Clear()
				DtReader = Me.SqlTransObj.SqlCmd.ExecuteReader
			End If 
			Result.IsHasResult = AssignResult(DtReader)
			DtReader.Close()
			DtReader = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch  ex as Exception
			If DtReader IsNot Nothing Then DtReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		
		If Me.SqlTransObj Is Nothing Then
			SqlCmd.Connection.Dispose()
			SqlCmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function
	
	''' <summary>
	''' Key recorded by BeginUpdate, which Update uses to find the row. It moves to the new key
	''' after a successful Update.
	''' </summary>
	Dim pkKodePekerjaan As String = Nothing 
	Dim FProcess_DailyWork_DescSA As String = "SELECT [KodePekerjaan], [KodeKerjaHarian], [UraianPekerjaan], [Sparepart], [Durasi], [Keterangan], [CB], [CO], [MB], [MO] FROM [Process_DailyWork_Desc];"
	Dim FProcess_DailyWork_DescSAF As String = "SELECT [KodePekerjaan], [KodeKerjaHarian], [UraianPekerjaan], [Sparepart], [Durasi], [Keterangan], [CB], [CO], [MB], [MO] FROM [Process_DailyWork_Desc] WHERE {0};"
	Dim FProcess_DailyWork_DescSAFTOPN As String = "SELECT TOP {1} [KodePekerjaan], [KodeKerjaHarian], [UraianPekerjaan], [Sparepart], [Durasi], [Keterangan], [CB], [CO], [MB], [MO] FROM [Process_DailyWork_Desc] WHERE {0};"
	Dim FProcess_DailyWork_DescSK As String = "SELECT [KodePekerjaan], [KodeKerjaHarian], [UraianPekerjaan], [Sparepart], [Durasi], [Keterangan], [CB], [CO], [MB], [MO] FROM [Process_DailyWork_Desc] WHERE [KodePekerjaan] = @pKodePekerjaan;"
	''' <summary>
	''' The insert is followed by a read-back of the same key in one batch, which is what lets
	''' Insert fill Rows.
	''' </summary>
	Dim FProcess_DailyWork_DescI As String = "INSERT INTO [Process_DailyWork_Desc] ([KodePekerjaan], [KodeKerjaHarian], [UraianPekerjaan], [Sparepart], [Durasi], [Keterangan], [CB], [CO], [MB], [MO]) VALUES (@pKodePekerjaan, @pKodeKerjaHarian, @pUraianPekerjaan, @pSparepart, @pDurasi, @pKeterangan, @pCB, @pCO, @pMB, @pMO); SELECT [KodePekerjaan], [KodeKerjaHarian], [UraianPekerjaan], [Sparepart], [Durasi], [Keterangan], [CB], [CO], [MB], [MO] FROM [Process_DailyWork_Desc] WHERE [KodePekerjaan] = @pKodePekerjaan;"
	''' <summary>
	''' The SELECT comes before the DELETE so the rows can still be read; the filtered delete below
	''' keeps the same order.
	''' </summary>
	Dim FProcess_DailyWork_DescD As String = "SELECT [KodePekerjaan], [KodeKerjaHarian], [UraianPekerjaan], [Sparepart], [Durasi], [Keterangan], [CB], [CO], [MB], [MO] FROM [Process_DailyWork_Desc] WHERE [KodePekerjaan] = @pKodePekerjaan; DELETE FROM [Process_DailyWork_Desc] WHERE [KodePekerjaan] = @pKodePekerjaan;"
	Dim FProcess_DailyWork_DescDF As String = "SELECT [KodePekerjaan], [KodeKerjaHarian], [UraianPekerjaan], [Sparepart], [Durasi], [Keterangan], [CB], [CO], [MB], [MO] FROM [Process_DailyWork_Desc] WHERE {0}; DELETE FROM [Process_DailyWork_Desc] WHERE {0};"
	Dim FProcess_DailyWork_DescT As String = "TRUNCATE TABLE [Process_DailyWork_Desc];"
	Dim FProcess_DailyWork_DescU As String = "UPDATE [Process_DailyWork_Desc] SET [KodePekerjaan] = @ppkKodePekerjaan, [KodeKerjaHarian] = @pKodeKerjaHarian, [UraianPekerjaan] = @pUraianPekerjaan, [Sparepart] = @pSparepart, [Durasi] = @pDurasi, [Keterangan] = @pKeterangan, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [KodePekerjaan] = @pkKodePekerjaan; SELECT [KodePekerjaan], [KodeKerjaHarian], [UraianPekerjaan], [Sparepart], [Durasi], [Keterangan], [CB], [CO], [MB], [MO] FROM [Process_DailyWork_Desc] WHERE [KodePekerjaan] = @ppkKodePekerjaan;"
	''' <summary>
	''' {0} is the filter used by both statements and {1} is the SET list. Rows are selected before
	''' the update, so Rows shows the old values.
	''' </summary>
	Dim FProcess_DailyWork_DescUF As String = "SELECT [KodePekerjaan], [KodeKerjaHarian], [UraianPekerjaan], [Sparepart], [Durasi], [Keterangan], [CB], [CO], [MB], [MO] FROM [Process_DailyWork_Desc] WHERE {0}; UPDATE [Process_DailyWork_Desc] SET {1} WHERE {0};"
	
	''' <summary>
	''' First step of a single-row update. The key is stored before the query runs, so it is kept
	''' even if no row is found or the query fails.
	''' </summary>
	Public Function BeginUpdate(pKodePekerjaan As String) As ExecutionResult
		pkKodePekerjaan = pKodePekerjaan
		
		Dim Result As ExecutionResult = New ExecutionResult()
		Dim SqlCmd As SqlCommand = Nothing
		Dim DtReader As SqlDataReader = Nothing
		If Me.SqlTransObj is Nothing Then
			SqlCmd = new SqlCommand()		
			SqlCmd.Connection = New SqlConnection(Me.ConnectionString)
			SqlCmd.CommandType = CommandType.Text
			SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlCmd.CommandText = FProcess_DailyWork_DescSK
			SqlCmd.Connection.Open()
		Else
			Me.SqlTransObj.SqlCmd.CommandType = CommandType.Text
			Me.SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			Me.SqlTransObj.SqlCmd.CommandText = FProcess_DailyWork_DescSK
		End If
		
		Try
			If Me.SqlTransObj Is Nothing Then
				SqlCmd.Parameters.Add("@pKodePekerjaan", SqlDbType.VarChar).Value = pKodePekerjaan
				DtReader = SqlCmd.ExecuteReader(Me.CommandBehaviour)
			Else
				Me.SqlTransObj.SqlCmd.Parameters.Clear()
				Me.SqlTransObj.SqlCmd.Parameters.Add("@pKodePekerjaan", SqlDbType.VarChar).Value = pKodePekerjaan
				DtReader = Me.SqlTransObj.SqlCmd.ExecuteReader
			End If
			
			' Rows is emptied here and not refilled; the fetched values go into a fresh UpdateRow
			' instead.
			Rows.Clear()
			UpdateRow = New Process_DailyWork_DescRow()
			' The result starts as EMPTY and becomes SUCCESS only once a row has been read. If
			' several rows share the key, the last one read wins. IsHasResult isn't set on this
			' path.
			Result.Result = RESULTTYPE.EMPTY
			
			Do While DtReader.Read()
				' KodePekerjaan and KodeKerjaHarian are copied without a DBNull check. The other
				' eight columns map DBNull to Nothing so that Update can turn them back into NULL.
				UpdateRow.KodePekerjaan = DtReader(0)
				UpdateRow.KodeKerjaHarian = DtReader(1)
				UpdateRow.UraianPekerjaan = IIf(DtReader.IsDBNull(2), Nothing, DtReader(2))
				UpdateRow.Sparepart = IIf(DtReader.IsDBNull(3), Nothing, DtReader(3))
				UpdateRow.Durasi = IIf(DtReader.IsDBNull(4), Nothing, DtReader(4))
				UpdateRow.Keterangan = IIf(DtReader.IsDBNull(5), Nothing, DtReader(5))
				UpdateRow.CB = IIf(DtReader.IsDBNull(6), Nothing, DtReader(6))
				UpdateRow.CO = IIf(DtReader.IsDBNull(7), Nothing, DtReader(7))
				UpdateRow.MB = IIf(DtReader.IsDBNull(8), Nothing, DtReader(8))
				UpdateRow.MO = IIf(DtReader.IsDBNull(9), Nothing, DtReader(9))
				Result.Result = RESULTTYPE.SUCCESS
			Loop
			DtReader.Close()
			DTReader = Nothing
		Catch  ex as Exception
			If DtReader IsNot Nothing Then DtReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		
		If Me.SqlTransObj Is Nothing Then
			SqlCmd.Connection.Dispose()
			SqlCmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function
	
	''' <summary>
	''' Second step: writes UpdateRow back to the row found by the stored key. If BeginUpdate has
	''' not recorded a key, it returns a new, unfilled ExecutionResult and leaves
	''' LastExecutionResult untouched.
	''' </summary>
	Public Function Update() As ExecutionResult
		If pkKodePekerjaan = Nothing Then
			Return New ExecutionResult()
		End If
		
		Dim Result As ExecutionResult = new ExecutionResult()
		Dim SqlCmd As SqlCommand = Nothing
		Dim DtReader As SqlDataReader = Nothing
		If SqlTransObj is Nothing Then
			SqlCmd = New SqlCommand()		
			SqlCmd.Connection = New SqlConnection(ConnectionString)
			SqlCmd.CommandType = CommandType.Text
			SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlCmd.CommandText = FProcess_DailyWork_DescU
			SqlCmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FProcess_DailyWork_DescU
		End If
		
		Try
			If SqlTransObj Is Nothing Then
				' On the standalone path the row is first read again by key through a separate
				' connection. That call refills Rows and sets LastExecutionResult, and both are
				' replaced further down in this method.
				GetDataByKey(pkKodePekerjaan)
				
				' The old key goes into the WHERE clause. For example, BeginUpdate("A") followed
				' by UpdateRow.KodePekerjaan = "B" renames row A to B and reads back B.
				SqlCmd.Parameters.Add("@pkKodePekerjaan", SqlDbType.VarChar).Value = pkKodePekerjaan
				' KodePekerjaan and KodeKerjaHarian are sent as they are; the other fields map
				' Nothing to DBNull.Value.
				SqlCmd.Parameters.Add("@ppkKodePekerjaan", SqlDbType.VarChar).Value = UpdateRow.KodePekerjaan
				SqlCmd.Parameters.Add("@pKodeKerjaHarian", SqlDbType.VarChar).Value = UpdateRow.KodeKerjaHarian
				SqlCmd.Parameters.Add("@pUraianPekerjaan", SqlDbType.VarChar).Value = IIf(UpdateRow.UraianPekerjaan Is Nothing, DBNull.Value, UpdateRow.UraianPekerjaan)
				SqlCmd.Parameters.Add("@pSparepart", SqlDbType.VarChar).Value = IIf(UpdateRow.Sparepart Is Nothing, DBNull.Value, UpdateRow.Sparepart)
				SqlCmd.Parameters.Add("@pDurasi", SqlDbType.DateTime).Value = IIf(UpdateRow.Durasi Is Nothing, DBNull.Value, UpdateRow.Durasi)
				SqlCmd.Parameters.Add("@pKeterangan", SqlDbType.VarChar).Value = IIf(UpdateRow.Keterangan Is Nothing, DBNull.Value, UpdateRow.Keterangan)
				SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
				SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
				SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				DtReader = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pkKodePekerjaan", SqlDbType.VarChar).Value = pkKodePekerjaan
				SqlTransObj.SqlCmd.Parameters.Add("@ppkKodePekerjaan", SqlDbType.VarChar).Value = UpdateRow.KodePekerjaan
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeKerjaHarian", SqlDbType.VarChar).Value = UpdateRow.KodeKerjaHarian
				SqlTransObj.SqlCmd.Parameters.Add("@pUraianPekerjaan", SqlDbType.VarChar).Value = IIf(UpdateRow.UraianPekerjaan Is Nothing, DBNull.Value, UpdateRow.UraianPekerjaan)
				SqlTransObj.SqlCmd.Parameters.Add("@pSparepart", SqlDbType.VarChar).Value = IIf(UpdateRow.Sparepart Is Nothing, DBNull.Value, UpdateRow.Sparepart)
				SqlTransObj.SqlCmd.Parameters.Add("@pDurasi", SqlDbType.DateTime).Value = IIf(UpdateRow.Durasi Is Nothing, DBNull.Value, UpdateRow.Durasi)
				SqlTransObj.SqlCmd.Parameters.Add("@pKeterangan", SqlDbType.VarChar).Value = IIf(UpdateRow.Keterangan Is Nothing, DBNull.Value, UpdateRow.Keterangan)
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
				SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				DtReader = SqlTransObj.SqlCmd.ExecuteReader
			End If
			Result.IsHasResult = AssignResult(DtReader)
			DtReader.Close()
			DtReader = Nothing
			' After a successful write the stored key follows the row, so a second Update without
			' another BeginUpdate targets the renamed row (B in the example above).
			pkKodePekerjaan = UpdateRow.KodePekerjaan
			Result.Result = RESULTTYPE.SUCCESS
		Catch  ex as Exception
			If DtReader IsNot Nothing Then DtReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		
		If SqlTransObj is Nothing Then
			SqlCmd.Connection.Dispose()
			SqlCmd.Dispose()
		End If
		
		LastExecutionResult = Result
		Return Result
	End Function
	
	''' <summary>
	''' Both arguments are written into the SQL as-is: Filter becomes both WHERE clauses and
	''' SetValues becomes the SET list, e.g. ("[KodePekerjaan] = 'A'", "[Keterangan] = 'done'").
	''' Rows receives the matching rows as they were before the update.
	''' </summary>
	Public Function UpdateFilter(Filter As String, SetValues As String) As ExecutionResult
	Dim Result As ExecutionResult = New ExecutionResult()
		
		Dim SqlCmd As SqlCommand = Nothing
		Dim DtReader As SqlDataReader = Nothing
		
		If Me.SqlTransObj Is Nothing Then
			SqlCmd = New SqlCommand()		
			SqlCmd.Connection = New SqlConnection(Me.ConnectionString)
			SqlCmd.CommandType = CommandType.Text
			SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlCmd.CommandText = string.Format(FProcess_DailyWork_DescUF, Filter, SetValues)
			SqlCmd.Connection.Open()
		Else
			Me.SqlTransObj.SqlCmd.CommandType = CommandType.text 
			Me.SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			Me.SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DailyWork_DescUF, Filter, SetValues)
		End If
  
		Try
			If Me.SqlTransObj Is Nothing Then
				DtReader = SqlCmd.ExecuteReader(Me.CommandBehaviour)
			Else
				Me.SqlTransObj.SqlCmd.Parameters.Clear()
				DtReader = Me.SqlTransObj.SqlCmd.ExecuteReader
			End If 
			Result.IsHasResult = AssignResult(DtReader)
			DtReader.Close()
			DtReader = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch  ex as Exception
			If DtReader IsNot Nothing Then DtReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		
		If Me.SqlTransObj Is Nothing Then
			SqlCmd.Connection.Dispose()
			SqlCmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function
	
	''' <summary>
	''' Sends every queued InsertRow entry to the table in one SqlBulkCopy. Rows and the read-back
	''' pattern are not involved.
	''' </summary>
	Public Function BulkInsert() As ExecutionResult
		Dim Result As ExecutionResult = New ExecutionResult()
		
		Try				
			' The columns are added without a type, so each defaults to String. SqlBulkCopy
			' converts the values to the destination column types as it writes.
			Dim dt As DataTable = New DataTable("Process_DailyWork_Desc")
			dt.Columns.Add("KodePekerjaan")
			dt.Columns.Add("KodeKerjaHarian")
			dt.Columns.Add("UraianPekerjaan")
			dt.Columns.Add("Sparepart")
			dt.Columns.Add("Durasi")
			dt.Columns.Add("Keterangan")
			dt.Columns.Add("CB")
			dt.Columns.Add("CO")
			dt.Columns.Add("MB")
			dt.Columns.Add("MO")
			For Each x As Process_DailyWork_DescRow In InsertRow
					' RowArray supplies each row's values in order. With no column mappings,
					' SqlBulkCopy matches columns by position, so that order and this column list
					' must both follow the table's column order.
					dt.Rows.Add(x.RowArray)
			Next

			If SqlTransObj is Nothing Then
				' Standalone path: a connection is opened just for the copy, and the Using block
				' disposes it.
				Using Conn As SqlConnection = new SqlConnection(ConnectionString)
				Conn.Open()
				Using bulkCopy As SqlBulkCopy = New SqlBulkCopy(Conn)
					bulkCopy.DestinationTableName = "Process_DailyWork_Desc"
					bulkCopy.WriteToServer(dt)
				End Using
				dt.Dispose()
				Result.Result = RESULTTYPE.SUCCESS
			End Using
			Else
				' Transaction path: the copy is enlisted in the caller's connection and
				' transaction, so it commits or rolls back with the rest of that transaction.
				Using bulkCopy As SqlBulkCopy = New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)			
					bulkCopy.DestinationTableName = "Process_DailyWork_Desc"
					bulkCopy.WriteToServer(dt)
				End Using
				dt.Dispose()
				Result.Result = RESULTTYPE.SUCCESS
			End If	
			' Reached only when the copy didn't throw, so a failure leaves the queue intact.
			InsertRow.Clear()
		
		Catch  ex as Exception
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		
		LastExecutionResult = Result
		Return Result
	End Function

	
	''' <summary>
	''' Returns True when at least one row with the given key exists, so True means the key is
	''' already in use. It runs through GetDataByKey, which replaces Rows and LastExecutionResult as
	''' a side effect. GetDataByKey catches query errors itself, and on that path IsHasResult is
	''' never assigned, so no exception reaches this method from the query.
	''' </summary>
	Public Function IsKeyAvailable(pKodePekerjaan as String) As Boolean
		Try 
			Dim Res As ExecutionResult = GetDataByKey(pKodePekerjaan)
			If Res.IsHasResult = True Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			Throw
		End Try
	End Function

	''' <summary>
	''' Shared by every query method. It clears Rows, copies each record of the current result set
	''' into a new row object by column position 0 to 9, and returns True when at least one record
	''' was read. Only the first result set is read, which is why the write batches put the SELECT
	''' they want returned first among the statements that return rows.
	''' </summary>
	Public Function AssignResult(Dr As SqlDataReader) As Boolean
		Rows.Clear()
		Do while Dr.Read
			Dim x As Process_DailyWork_DescRow = New Process_DailyWork_DescRow()
			' The positions must match the SELECT column order in the templates above. The first
			' two columns are copied without the DBNull check the others get, so they are expected
			' to be non-NULL.
			x.KodePekerjaan = DR(0)
			x.KodeKerjaHarian = DR(1)
			' For example, a record whose Sparepart is NULL gives x.Sparepart = Nothing rather
			' than DBNull.Value.
			x.UraianPekerjaan = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
			x.Sparepart = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
			x.Durasi = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
			x.Keterangan = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
			x.CB = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
			x.CO = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
			x.MB = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
			x.MO = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
			Rows.Add(x)
		Loop
		If Rows.Count > 0 Then
			Return True
		Else
			Return False
		End If 
	End Function

End Class
