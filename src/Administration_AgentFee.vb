Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

''' <summary>
''' Reads and writes the Administration_AgentFee table through fixed SQL strings, copying every
''' returned result set into the Rows list of Administration_AgentFeeRow objects and recording each
''' outcome in LastExecutionResult. Each data method takes one of two paths: with a connection
''' string it opens, uses and closes its own SqlConnection per call; with a SqlTrans it reuses that
''' object's SqlCmd and replaces its text and parameters each time. Reads, inserts, deletes and
''' updates all hand their reader to AssignResult, which is why several SQL strings pair a SELECT
''' with the write. Editing one row takes a fixed order of calls: BeginUpdate loads the row into
''' UpdateRow and remembers its key, the caller changes UpdateRow, and then Update or UpdateNoSelect
''' writes it back. BulkInsert instead streams the rows staged in InsertRow through SqlBulkCopy.
''' </summary>
Public Class Administration_AgentFee
	Public ConnectionString As String = ""
	''' <summary>
	''' Passed to ExecuteReader only on the connection-string path; with CloseConnection, closing
	''' the reader also closes that call's connection.
	''' </summary>
	Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
	''' <summary>
	''' Overwritten at the end of each data method, so it reflects the latest completed call; the
	''' early returns in Update and UpdateNoSelect leave it unchanged.
	''' </summary>
	Public LastExecutionResult As New ExecutionResult
	''' <summary>
	''' Cleared and refilled by AssignResult on every call that reads a result; BeginUpdate clears
	''' it without refilling it.
	''' </summary>
	Public Rows As New List(Of Administration_AgentFeeRow)
	''' <summary>
	''' Row being edited: BeginUpdate fills it from the database, the caller changes its fields, and
	''' Update or UpdateNoSelect sends all five fields back.
	''' </summary>
	Public UpdateRow As New Administration_AgentFeeRow
	''' <summary>
	''' Staging list for BulkInsert; it is emptied only after a successful bulk write.
	''' </summary>
	Public InsertRow As New List(Of Administration_AgentFeeRow)
	''' <summary>
	''' Set only by the SqlTrans constructor; when present, every method runs on its SqlCmd, SqlCon
	''' and SqlTrn instead of opening a connection.
	''' </summary>
	Private SqlTransObj As SqlTrans
	''' <summary>
	''' Column rename pairs, rebuilt by PrepareNewColName for the DataTable property.
	''' </summary>
	Private SubColNameList As New List(Of SubsColName)
	''' <summary>
	''' Key of the row being edited as it currently stands in the table; BeginUpdate sets both key
	''' fields, and a successful Update moves them to the new key values.
	''' </summary>
	Private pkKodeAgen As String = Nothing
	Private pkTipeBusHelper As String = Nothing

	''' <summary>
	''' Every SELECT here lists the five columns in the same order because AssignResult and
	''' BeginUpdate read them by ordinal 0 to 4.
	''' </summary>
	Dim FAdministration_AgentFeeSA As String = "SELECT [KodeAgen], [TipeBusHelper], [Komisi], [PotonganMakanan], [Sales] FROM [Administration_AgentFee];"
	Dim FAdministration_AgentFeeSAF As String = "SELECT [KodeAgen], [TipeBusHelper], [Komisi], [PotonganMakanan], [Sales] FROM [Administration_AgentFee] WHERE {0};"
	''' <summary>
	''' {0} receives the filter text and {1} the row count, e.g. filter [Sales] &gt; 0 with 5 rows
	''' gives SELECT TOP 5 ... WHERE [Sales] &gt; 0;.
	''' </summary>
	Dim FAdministration_AgentFeeSAFTOPN As String = "SELECT TOP {1} [KodeAgen], [TipeBusHelper], [Komisi], [PotonganMakanan], [Sales] FROM [Administration_AgentFee] WHERE {0};"
	Dim FAdministration_AgentFeeSK As String = "SELECT [KodeAgen], [TipeBusHelper], [Komisi], [PotonganMakanan], [Sales] FROM [Administration_AgentFee] WHERE [KodeAgen] = @pKodeAgen AND [TipeBusHelper] = @pTipeBusHelper;"
	''' <summary>
	''' The trailing SELECT reads the new row back by its key, so after Insert the Rows list holds
	''' the row as stored; the reader's first result set is this SELECT because the INSERT returns
	''' none.
	''' </summary>
	Dim FAdministration_AgentFeeI As String = "INSERT INTO [Administration_AgentFee] ([KodeAgen], [TipeBusHelper], [Komisi], [PotonganMakanan], [Sales]) VALUES (@pKodeAgen, @pTipeBusHelper, @pKomisi, @pPotonganMakanan, @pSales); SELECT [KodeAgen], [TipeBusHelper], [Komisi], [PotonganMakanan], [Sales] FROM [Administration_AgentFee] WHERE [KodeAgen] = @pKodeAgen AND [TipeBusHelper] = @pTipeBusHelper;"
	Dim FAdministration_AgentFeeI_NS As String = "INSERT INTO [Administration_AgentFee] ([KodeAgen], [TipeBusHelper], [Komisi], [PotonganMakanan], [Sales]) VALUES (@pKodeAgen, @pTipeBusHelper, @pKomisi, @pPotonganMakanan, @pSales);"
	''' <summary>
	''' The SELECT runs before the DELETE, so Rows receives the rows being removed.
	''' </summary>
	Dim FAdministration_AgentFeeD As String = "SELECT [KodeAgen], [TipeBusHelper], [Komisi], [PotonganMakanan], [Sales] FROM [Administration_AgentFee] WHERE [KodeAgen] = @pKodeAgen AND [TipeBusHelper] = @pTipeBusHelper; DELETE FROM [Administration_AgentFee] WHERE [KodeAgen] = @pKodeAgen AND [TipeBusHelper] = @pTipeBusHelper;"
	''' <summary>
	''' {0} appears twice, so the same filter chooses both the rows returned and the rows deleted.
	''' </summary>
	Dim FAdministration_AgentFeeDF As String = "SELECT [KodeAgen], [TipeBusHelper], [Komisi], [PotonganMakanan], [Sales] FROM [Administration_AgentFee] WHERE {0}; DELETE FROM [Administration_AgentFee] WHERE {0};"
	Dim FAdministration_AgentFeeT As String = "TRUNCATE TABLE [Administration_AgentFee];"
	Dim FAdministration_AgentFeeU As String = "UPDATE [Administration_AgentFee] SET [KodeAgen] = @ppkKodeAgen, [TipeBusHelper] = @ppkTipeBusHelper, [Komisi] = @pKomisi, [PotonganMakanan] = @pPotonganMakanan, [Sales] = @pSales WHERE [KodeAgen] = @pkKodeAgen AND [TipeBusHelper] = @pkTipeBusHelper; SELECT [KodeAgen], [TipeBusHelper], [Komisi], [PotonganMakanan], [Sales] FROM [Administration_AgentFee] WHERE [KodeAgen] = @ppkKodeAgen AND [TipeBusHelper] = @ppkTipeBusHelper;"
	Dim FAdministration_AgentFeeU_NS As String = "UPDATE [Administration_AgentFee] SET [KodeAgen] = @ppkKodeAgen, [TipeBusHelper] = @ppkTipeBusHelper, [Komisi] = @pKomisi, [PotonganMakanan] = @pPotonganMakanan, [Sales] = @pSales WHERE [KodeAgen] = @pkKodeAgen AND [TipeBusHelper] = @pkTipeBusHelper;"
	''' <summary>
	''' The SELECT comes before the UPDATE, so Rows gets the matching rows as they were before the
	''' SetValues text in {1} is applied.
	''' </summary>
	Dim FAdministration_AgentFeeUF As String = "SELECT [KodeAgen], [TipeBusHelper], [Komisi], [PotonganMakanan], [Sales] FROM [Administration_AgentFee] WHERE {0}; UPDATE [Administration_AgentFee] SET {1} WHERE {0};"

	' Initiate
	''' <summary>
	''' AgentFeeConstructor with ConnectionString
	''' </summary>
	Public Sub New(ByVal pConnectionString As String)
		' Connection-string mode: each data method opens its own connection from this string and
		' closes it before returning.
		ConnectionString = pConnectionString
	End Sub

	''' <summary>
	''' AgentFeeConstructor with SqlTrans
	''' </summary>
	Public Sub New(ByRef pSqlTransaction As SqlTrans)
		' Transaction mode: every method runs on this object's shared command, and nothing in this
		' class commits or rolls the transaction back.
		SqlTransObj = pSqlTransaction
	End Sub

	''' <summary>
	''' Retrieve All Data on AgentFee
	''' </summary>
	''' <returns>ExecutionResult</returns>
	Public Function GetData() As ExecutionResult
		Dim Result As New ExecutionResult
		Dim SqlCom As SqlCommand = Nothing
		Dim SqlDr As SqlDataReader = Nothing

		' Connection setup sits outside the Try, so a failed Open throws to the caller instead of
		' returning FAILED; the same holds in every data method.
		If SqlTransObj Is Nothing Then
			SqlCom = New SqlCommand
			SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
			SqlCom.CommandType = CommandType.Text
			SqlCom.CommandTimeout = CommandTimeout
			SqlCom.CommandText = FAdministration_AgentFeeSA
			SqlCom.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FAdministration_AgentFeeSA
		End If

		Try
			If SqlTransObj Is Nothing Then
				SqlDr = SqlCom.ExecuteReader(CommandBehaviour)
			Else
				' The shared command may still hold parameters from an earlier call; clearing them
				' stops leftovers from being sent with this parameterless query.
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
			End If

			' AssignResult replaces Rows, and IsHasResult is True when at least one row came back.
			Result.IsHasResult = AssignResult(SqlDr)
			SqlDr.Close() : SqlDr = Nothing
			' EMPTY versus SUCCESS depends only on the row count; a read error lands in the Catch
			' as FAILED with the exception message.
			If (Me.Rows.Count = 0) Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If SqlDr IsNot Nothing Then SqlDr.Close() : SqlDr = Nothing
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try

		' Only the connection-string path owns SqlCom; the shared transaction command is left in
		' place for later calls.
		If SqlTransObj Is Nothing Then
			SqlCom.Connection.Close()
			SqlCom.Dispose()
		End If

		LastExecutionResult = Result
		Return Result
	End Function

	''' <summary>
	''' Retrieve Single Data on AgentFee
	''' </summary>
	''' <returns>ExecutionResult</returns>
	Public Function GetDataByKey( _
		ByVal pKodeAgen As String, _
		ByVal pTipeBusHelper As String _
		) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim SqlCom As SqlCommand = Nothing
		Dim SqlDr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCom = New SqlCommand
			SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
			SqlCom.CommandType = CommandType.Text
			SqlCom.CommandTimeout = CommandTimeout
			SqlCom.CommandText = FAdministration_AgentFeeSK
			SqlCom.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FAdministration_AgentFeeSK
		End If

		Try
			If SqlTransObj Is Nothing Then
				' Parameters are then addressed by position, so each Add must come in the same
				' order as the indexes that follow it.
				SqlCom.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
				SqlCom.Parameters(0).Value = pKodeAgen
				SqlCom.Parameters.Add("@pTipeBusHelper", SqlDbType.VarChar)
				SqlCom.Parameters(1).Value = pTipeBusHelper
				SqlDr = SqlCom.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = pKodeAgen
				SqlTransObj.SqlCmd.Parameters.Add("@pTipeBusHelper", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(1).Value = pTipeBusHelper
				SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
			End If

			Result.IsHasResult = AssignResult(SqlDr)
			SqlDr.Close() : SqlDr = Nothing
			' Zero matching rows gives EMPTY, and IsKeyAvailable relies on the matching
			' IsHasResult value.
			If (Me.Rows.Count = 0) Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If SqlDr IsNot Nothing Then SqlDr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
			SqlCom.Connection.Close()
			SqlCom.Dispose()
		End If

		LastExecutionResult = Result
		Return Result
	End Function

	''' <summary>
	''' Retrieve Data on AgentFee Specified by Filter parameters
	''' </summary>
	''' <returns>ExecutionResult</returns>
	Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim SqlCom As SqlCommand = Nothing
		Dim SqlDr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCom = New SqlCommand
			SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
			SqlCom.CommandType = CommandType.Text
			SqlCom.CommandTimeout = CommandTimeout
			' Filter becomes the WHERE clause exactly as written, e.g. [KodeAgen] = 'A1', so it
			' must be valid T-SQL for this table.
			SqlCom.CommandText = String.Format(FAdministration_AgentFeeSAF, Filter)
			SqlCom.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_AgentFeeSAF, Filter)
		End If

		Try
			If SqlTransObj Is Nothing Then
				SqlDr = SqlCom.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
			End If

			Result.IsHasResult = AssignResult(SqlDr)
			SqlDr.Close() : SqlDr = Nothing
			If (Me.Rows.Count = 0) Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If SqlDr IsNot Nothing Then SqlDr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
			SqlCom.Connection.Close()
			SqlCom.Dispose()
		End If

		LastExecutionResult = Result
		Return Result
	End Function

	''' <summary>
	''' Retrieve Top N Data on AgentFee Specified by Filter parameters
	''' </summary>
	''' <returns>ExecutionResult</returns>
	Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim SqlCom As SqlCommand = Nothing
		Dim SqlDr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCom = New SqlCommand
			SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
			SqlCom.CommandType = CommandType.Text
			SqlCom.CommandTimeout = CommandTimeout
			' NumberOfRows is formatted as text into TOP; a value of 0 returns no rows and
			' therefore EMPTY, while a negative value is rejected by the server and ends as
			' FAILED.
			SqlCom.CommandText = String.Format(FAdministration_AgentFeeSAFTOPN, Filter, NumberOfRows)
			SqlCom.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_AgentFeeSAFTOPN, Filter, NumberOfRows)
		End If

		Try
			If SqlTransObj Is Nothing Then
				SqlDr = SqlCom.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
			End If

			Result.IsHasResult = AssignResult(SqlDr)
			SqlDr.Close() : SqlDr = Nothing
			If (Me.Rows.Count = 0) Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If SqlDr IsNot Nothing Then SqlDr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
			SqlCom.Connection.Close()
			SqlCom.Dispose()
		End If

		LastExecutionResult = Result
		Return Result
	End Function

	''' <summary>
	''' Insert Data on AgentFee
	''' </summary>
	''' <returns>ExecutionResult</returns>
	Public Function Insert( _
		ByVal pKodeAgen As Object, _
		ByVal pTipeBusHelper As Object, _
		ByVal pKomisi As Object, _
		ByVal pPotonganMakanan As Object, _
		ByVal pSales As Object _
		) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim SqlCom As SqlCommand = Nothing
		Dim SqlDr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCom = New SqlCommand
			SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
			SqlCom.CommandType = CommandType.Text
			SqlCom.CommandTimeout = CommandTimeout
			SqlCom.CommandText = FAdministration_AgentFeeI
			SqlCom.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FAdministration_AgentFeeI
		End If

		Try
			If SqlTransObj Is Nothing Then
				SqlCom.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
				' IIf maps a Nothing argument to DBNull.Value so the column is stored as NULL; any
				' other object is converted to the declared parameter type at execution, and a
				' failed conversion ends in the Catch as FAILED.
				SqlCom.Parameters(0).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
				SqlCom.Parameters.Add("@pTipeBusHelper", SqlDbType.VarChar)
				SqlCom.Parameters(1).Value = IIf(pTipeBusHelper Is Nothing, DBNull.Value, pTipeBusHelper)
				' Komisi and Sales are sent as Decimal, while the key fields and PotonganMakanan
				' are sent as VarChar.
				SqlCom.Parameters.Add("@pKomisi", SqlDbType.Decimal)
				SqlCom.Parameters(2).Value = IIf(pKomisi Is Nothing, DBNull.Value, pKomisi)
				SqlCom.Parameters.Add("@pPotonganMakanan", SqlDbType.VarChar)
				SqlCom.Parameters(3).Value = IIf(pPotonganMakanan Is Nothing, DBNull.Value, pPotonganMakanan)
				SqlCom.Parameters.Add("@pSales", SqlDbType.Decimal)
				SqlCom.Parameters(4).Value = IIf(pSales Is Nothing, DBNull.Value, pSales)
				SqlDr = SqlCom.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
				SqlTransObj.SqlCmd.Parameters.Add("@pTipeBusHelper", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTipeBusHelper Is Nothing, DBNull.Value, pTipeBusHelper)
				SqlTransObj.SqlCmd.Parameters.Add("@pKomisi", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKomisi Is Nothing, DBNull.Value, pKomisi)
				SqlTransObj.SqlCmd.Parameters.Add("@pPotonganMakanan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pPotonganMakanan Is Nothing, DBNull.Value, pPotonganMakanan)
				SqlTransObj.SqlCmd.Parameters.Add("@pSales", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pSales Is Nothing, DBNull.Value, pSales)
				SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
			End If

			Result.IsHasResult = AssignResult(SqlDr)
			SqlDr.Close() : SqlDr = Nothing
			' SUCCESS does not depend on Rows; Rows holds the row read back by the trailing
			' SELECT, and IsHasResult tells whether it was found.
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If SqlDr IsNot Nothing Then SqlDr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
			SqlCom.Connection.Close()
			SqlCom.Dispose()
		End If

		LastExecutionResult = Result
		Return Result
	End Function

	''' <summary>
	''' Insert Data On AgentFee without returning any values
	''' </summary>
	''' <returns>ExecutionResult</returns>
	Public Function InsertNoSelect( _
		ByVal pKodeAgen As Object, _
		ByVal pTipeBusHelper As Object, _
		ByVal pKomisi As Object, _
		ByVal pPotonganMakanan As Object, _
		ByVal pSales As Object _
		) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim SqlCom As SqlCommand = Nothing
		Dim SqlDr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCom = New SqlCommand
			SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
			SqlCom.CommandType = CommandType.Text
			SqlCom.CommandTimeout = CommandTimeout
			SqlCom.CommandText = FAdministration_AgentFeeI_NS
			SqlCom.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FAdministration_AgentFeeI_NS
		End If

		Try
			If SqlTransObj Is Nothing Then
				SqlCom.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
				SqlCom.Parameters(0).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
				SqlCom.Parameters.Add("@pTipeBusHelper", SqlDbType.VarChar)
				SqlCom.Parameters(1).Value = IIf(pTipeBusHelper Is Nothing, DBNull.Value, pTipeBusHelper)
				SqlCom.Parameters.Add("@pKomisi", SqlDbType.Decimal)
				SqlCom.Parameters(2).Value = IIf(pKomisi Is Nothing, DBNull.Value, pKomisi)
				SqlCom.Parameters.Add("@pPotonganMakanan", SqlDbType.VarChar)
				SqlCom.Parameters(3).Value = IIf(pPotonganMakanan Is Nothing, DBNull.Value, pPotonganMakanan)
				SqlCom.Parameters.Add("@pSales", SqlDbType.Decimal)
				SqlCom.Parameters(4).Value = IIf(pSales Is Nothing, DBNull.Value, pSales)
				' This statement returns no result set, so AssignResult only empties Rows, and
				' IsHasResult comes back False even when the insert worked.
				SqlDr = SqlCom.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
				SqlTransObj.SqlCmd.Parameters.Add("@pTipeBusHelper", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTipeBusHelper Is Nothing, DBNull.Value, pTipeBusHelper)
				SqlTransObj.SqlCmd.Parameters.Add("@pKomisi", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKomisi Is Nothing, DBNull.Value, pKomisi)
				SqlTransObj.SqlCmd.Parameters.Add("@pPotonganMakanan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pPotonganMakanan Is Nothing, DBNull.Value, pPotonganMakanan)
				SqlTransObj.SqlCmd.Parameters.Add("@pSales", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pSales Is Nothing, DBNull.Value, pSales)
				SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
			End If

			Result.IsHasResult = AssignResult(SqlDr)
			SqlDr.Close() : SqlDr = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If SqlDr IsNot Nothing Then SqlDr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
			SqlCom.Connection.Close()
			SqlCom.Dispose()
		End If

		LastExecutionResult = Result
		Return Result
	End Function

	''' <summary>
	''' Delete Data on AgentFee Specified by Key Parameters
	''' </summary>
	''' <returns>ExecutionResult</returns>
	Public Function DeleteByKey( _
		ByVal pKodeAgen As String, _
		ByVal pTipeBusHelper As String _
		) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim SqlCom As SqlCommand = Nothing
		Dim SqlDr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCom = New SqlCommand
			SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
			SqlCom.CommandType = CommandType.Text
			SqlCom.CommandTimeout = CommandTimeout
			SqlCom.CommandText = FAdministration_AgentFeeD
			SqlCom.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FAdministration_AgentFeeD
		End If

		Try
			If SqlTransObj Is Nothing Then
				SqlCom.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
				SqlCom.Parameters(0).Value = pKodeAgen
				SqlCom.Parameters.Add("@pTipeBusHelper", SqlDbType.VarChar)
				SqlCom.Parameters(1).Value = pTipeBusHelper
				SqlDr = SqlCom.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = pKodeAgen
				SqlTransObj.SqlCmd.Parameters.Add("@pTipeBusHelper", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(1).Value = pTipeBusHelper
				SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
			End If

			Result.IsHasResult = AssignResult(SqlDr)
			SqlDr.Close() : SqlDr = Nothing
			' SUCCESS is reported even when no row matched; check IsHasResult or Rows to learn
			' whether anything was deleted.
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If SqlDr IsNot Nothing Then SqlDr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
			SqlCom.Connection.Close()
			SqlCom.Dispose()
		End If

		LastExecutionResult = Result
		Return Result
	End Function

	''' <summary>
	''' Delete Data on AgentFee Specified by Filter parameters
	''' </summary>
	''' <returns>ExecutionResult</returns>
	Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim SqlCom As SqlCommand = Nothing
		Dim SqlDr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCom = New SqlCommand
			SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
			SqlCom.CommandType = CommandType.Text
			SqlCom.CommandTimeout = CommandTimeout
			' Because the SELECT runs first, Rows lists every row the filter removes; a filter
			' matching nothing still yields SUCCESS with IsHasResult False.
			SqlCom.CommandText = String.Format(FAdministration_AgentFeeDF, Filter)
			SqlCom.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_AgentFeeDF, Filter)
		End If

		Try
			If SqlTransObj Is Nothing Then
				SqlDr = SqlCom.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
			End If

			Result.IsHasResult = AssignResult(SqlDr)
			SqlDr.Close() : SqlDr = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If SqlDr IsNot Nothing Then SqlDr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
			SqlCom.Connection.Close()
			SqlCom.Dispose()
		End If

		LastExecutionResult = Result
		Return Result
	End Function

	''' <summary>
	''' Truncate All Data on AgentFee
	''' </summary>
	''' <returns>ExecutionResult</returns>
	Public Function Truncate() As ExecutionResult
		Dim Result As New ExecutionResult
		Dim SqlCom As SqlCommand = Nothing
		Dim SqlDr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCom = New SqlCommand
			SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
			SqlCom.CommandType = CommandType.Text
			SqlCom.CommandTimeout = CommandTimeout
			' TRUNCATE returns no rows, so AssignResult leaves Rows empty and IsHasResult False.
			SqlCom.CommandText = FAdministration_AgentFeeT
			SqlCom.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FAdministration_AgentFeeT
		End If

		Try
			If SqlTransObj Is Nothing Then
				SqlDr = SqlCom.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
			End If

			Result.IsHasResult = AssignResult(SqlDr)
			SqlDr.Close() : SqlDr = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If SqlDr IsNot Nothing Then SqlDr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
			SqlCom.Connection.Close()
			SqlCom.Dispose()
		End If

		LastExecutionResult = Result
		Return Result
	End Function

	''' <summary>
	''' Retrieve Single Data on AgentFee in order to Update
	''' </summary>
	''' <returns>ExecutionResult</returns>
	Public Function BeginUpdate( _
		ByVal pKodeAgen As String, _
		ByVal pTipeBusHelper As String _
		) As ExecutionResult
		' The key is stored before the query runs, so it stays set even when the row is missing or
		' the read fails, and a later Update targets this key regardless.
		pkKodeAgen = pKodeAgen
		pkTipeBusHelper = pTipeBusHelper

		Dim Result As New ExecutionResult
		Dim SqlCom As SqlCommand = Nothing
		Dim SqlDr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCom = New SqlCommand
			SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
			SqlCom.CommandType = CommandType.Text
			SqlCom.CommandTimeout = CommandTimeout
			SqlCom.CommandText = FAdministration_AgentFeeSK
			SqlCom.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FAdministration_AgentFeeSK
		End If

		Try
			If SqlTransObj Is Nothing Then
				SqlCom.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
				SqlCom.Parameters(0).Value = pKodeAgen
				SqlCom.Parameters.Add("@pTipeBusHelper", SqlDbType.VarChar)
				SqlCom.Parameters(1).Value = pTipeBusHelper
				SqlDr = SqlCom.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = pKodeAgen
				SqlTransObj.SqlCmd.Parameters.Add("@pTipeBusHelper", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(1).Value = pTipeBusHelper
				SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
			End If

			' Rows is emptied but not refilled here; the row goes only into UpdateRow, and a
			' missing key leaves UpdateRow as a new, unfilled row.
			Rows.Clear()
			UpdateRow = New Administration_AgentFeeRow
			' Starts at EMPTY and turns to SUCCESS once a row is read; IsHasResult is never set in
			' this method.
			Result.Result = RESULTTYPE.EMPTY
			' If several rows matched, each pass overwrites UpdateRow, so the last row read wins.
			Do While SqlDr.Read()
				' Key columns are cast directly, so a NULL there throws and ends as FAILED; Komisi
				' and Sales become Double or Nothing, and PotonganMakanan keeps the reader's
				' object or Nothing.
				UpdateRow.KodeAgen = CType(SqlDr(0), String)
				UpdateRow.TipeBusHelper = CType(SqlDr(1), String)
				If SqlDr.IsDBNull(2) Then
					UpdateRow.Komisi = Nothing
				Else
					UpdateRow.Komisi = CType(SqlDr(2), System.Double)
				End If
				UpdateRow.PotonganMakanan = IIf(SqlDr.IsDBNull(3), Nothing, SqlDr(3))
				If SqlDr.IsDBNull(4) Then
					UpdateRow.Sales = Nothing
				Else
					UpdateRow.Sales = CType(SqlDr(4), System.Double)
				End If
				Result.Result = RESULTTYPE.SUCCESS
			Loop
			SqlDr.Close() : SqlDr = Nothing
		Catch ex As Exception
			If SqlDr IsNot Nothing Then SqlDr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
			SqlCom.Connection.Close()
			SqlCom.Dispose()
		End If

		LastExecutionResult = Result
		Return Result
	End Function

	''' <summary>
	''' Update Data on AgentFee
	''' </summary>
	''' <returns>ExecutionResult</returns>
	Public Function Update() As ExecutionResult
		' VB compares a String as equal to Nothing when it is Nothing or empty, so without a key
		' from BeginUpdate the method returns a new ExecutionResult at once, runs no SQL and
		' leaves LastExecutionResult untouched.
		If pkKodeAgen = Nothing Then
			Return New ExecutionResult
		End If
		If pkTipeBusHelper = Nothing Then
			Return New ExecutionResult
		End If

		Dim Result As New ExecutionResult
		Dim SqlCom As SqlCommand = Nothing
		Dim SqlDr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCom = New SqlCommand
			SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
			SqlCom.CommandType = CommandType.Text
			SqlCom.CommandTimeout = CommandTimeout
			SqlCom.CommandText = FAdministration_AgentFeeU
			SqlCom.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FAdministration_AgentFeeU
		End If

		Try
			If SqlTransObj Is Nothing Then
				' Only the connection-string path calls GetDataByKey first, on a separate
				' connection; it replaces Rows and LastExecutionResult, and this method overwrites
				' both again before it returns.
				GetDataByKey(pkKodeAgen, pkTipeBusHelper)
				SqlCom.Parameters.Add("@pkKodeAgen", SqlDbType.VarChar)
				' Indexes 0 and 1 carry the stored current key for the WHERE clause, and 2 and 3
				' carry the possibly changed key from UpdateRow for the SET clause.
				SqlCom.Parameters(0).Value = pkKodeAgen
				SqlCom.Parameters.Add("@pkTipeBusHelper", SqlDbType.VarChar)
				SqlCom.Parameters(1).Value = pkTipeBusHelper
				SqlCom.Parameters.Add("@ppkKodeAgen", SqlDbType.VarChar)
				SqlCom.Parameters(2).Value = UpdateRow.KodeAgen
				SqlCom.Parameters.Add("@ppkTipeBusHelper", SqlDbType.VarChar)
				SqlCom.Parameters(3).Value = UpdateRow.TipeBusHelper
				SqlCom.Parameters.Add("@pKomisi", SqlDbType.Decimal)
				SqlCom.Parameters(4).Value = IIf(UpdateRow.Komisi Is Nothing, DBNull.Value, UpdateRow.Komisi)
				SqlCom.Parameters.Add("@pPotonganMakanan", SqlDbType.VarChar)
				SqlCom.Parameters(5).Value = IIf(UpdateRow.PotonganMakanan Is Nothing, DBNull.Value, UpdateRow.PotonganMakanan)
				SqlCom.Parameters.Add("@pSales", SqlDbType.Decimal)
				SqlCom.Parameters(6).Value = IIf(UpdateRow.Sales Is Nothing, DBNull.Value, UpdateRow.Sales)
				SqlDr = SqlCom.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pkKodeAgen", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeAgen
				SqlTransObj.SqlCmd.Parameters.Add("@pkTipeBusHelper", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(1).Value = pkTipeBusHelper
				SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeAgen", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.KodeAgen
				SqlTransObj.SqlCmd.Parameters.Add("@ppkTipeBusHelper", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.TipeBusHelper
				SqlTransObj.SqlCmd.Parameters.Add("@pKomisi", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.Komisi Is Nothing, DBNull.Value, UpdateRow.Komisi)
				SqlTransObj.SqlCmd.Parameters.Add("@pPotonganMakanan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.PotonganMakanan Is Nothing, DBNull.Value, UpdateRow.PotonganMakanan)
				SqlTransObj.SqlCmd.Parameters.Add("@pSales", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.Sales Is Nothing, DBNull.Value, UpdateRow.Sales)
				SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
			End If

			Result.IsHasResult = AssignResult(SqlDr)
			SqlDr.Close() : SqlDr = Nothing
			' The stored key follows the row to its new values, so another Update without a fresh
			' BeginUpdate still finds it; e.g. key A1/X changed in UpdateRow to A2/X makes the
			' next Update match A2/X.
			pkKodeAgen = UpdateRow.KodeAgen
			pkTipeBusHelper = UpdateRow.TipeBusHelper
			' SUCCESS does not check how many rows were updated; Rows shows what the trailing
			' SELECT found under the new key.
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If SqlDr IsNot Nothing Then SqlDr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
			SqlCom.Connection.Close()
			SqlCom.Dispose()
		End If

		LastExecutionResult = Result
		Return Result
	End Function

	''' <summary>
	''' Update Data On AgentFee without Selecting any Data
	''' </summary>
	''' <returns>ExecutionResult</returns>
	Public Function UpdateNoSelect() As ExecutionResult
		If pkKodeAgen = Nothing Then
			Return New ExecutionResult
		End If
		If pkTipeBusHelper = Nothing Then
			Return New ExecutionResult
		End If

		Dim Result As New ExecutionResult
		Dim SqlCom As SqlCommand = Nothing
		Dim SqlDr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCom = New SqlCommand
			SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
			SqlCom.CommandType = CommandType.Text
			SqlCom.CommandTimeout = CommandTimeout
			SqlCom.CommandText = FAdministration_AgentFeeU_NS
			SqlCom.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FAdministration_AgentFeeU_NS
		End If

		Try
			If SqlTransObj Is Nothing Then
				' As in Update, this lookup happens only without a SqlTrans, and the Rows it loads
				' are cleared again by AssignResult below.
				GetDataByKey(pkKodeAgen, pkTipeBusHelper)
				SqlCom.Parameters.Add("@pkKodeAgen", SqlDbType.VarChar)
				SqlCom.Parameters(0).Value = pkKodeAgen
				SqlCom.Parameters.Add("@pkTipeBusHelper", SqlDbType.VarChar)
				SqlCom.Parameters(1).Value = pkTipeBusHelper
				SqlCom.Parameters.Add("@ppkKodeAgen", SqlDbType.VarChar)
				SqlCom.Parameters(2).Value = UpdateRow.KodeAgen
				SqlCom.Parameters.Add("@ppkTipeBusHelper", SqlDbType.VarChar)
				SqlCom.Parameters(3).Value = UpdateRow.TipeBusHelper
				SqlCom.Parameters.Add("@pKomisi", SqlDbType.Decimal)
				SqlCom.Parameters(4).Value = IIf(UpdateRow.Komisi Is Nothing, DBNull.Value, UpdateRow.Komisi)
				SqlCom.Parameters.Add("@pPotonganMakanan", SqlDbType.VarChar)
				SqlCom.Parameters(5).Value = IIf(UpdateRow.PotonganMakanan Is Nothing, DBNull.Value, UpdateRow.PotonganMakanan)
				SqlCom.Parameters.Add("@pSales", SqlDbType.Decimal)
				SqlCom.Parameters(6).Value = IIf(UpdateRow.Sales Is Nothing, DBNull.Value, UpdateRow.Sales)
				SqlDr = SqlCom.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pkKodeAgen", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeAgen
				SqlTransObj.SqlCmd.Parameters.Add("@pkTipeBusHelper", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(1).Value = pkTipeBusHelper
				SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeAgen", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.KodeAgen
				SqlTransObj.SqlCmd.Parameters.Add("@ppkTipeBusHelper", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.TipeBusHelper
				SqlTransObj.SqlCmd.Parameters.Add("@pKomisi", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.Komisi Is Nothing, DBNull.Value, UpdateRow.Komisi)
				SqlTransObj.SqlCmd.Parameters.Add("@pPotonganMakanan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.PotonganMakanan Is Nothing, DBNull.Value, UpdateRow.PotonganMakanan)
				SqlTransObj.SqlCmd.Parameters.Add("@pSales", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.Sales Is Nothing, DBNull.Value, UpdateRow.Sales)
				SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
			End If

			' The UPDATE has no result set, so AssignResult empties Rows, and IsHasResult is False
			' even after a successful update.
			Result.IsHasResult = AssignResult(SqlDr)
			SqlDr.Close() : SqlDr = Nothing
			' Same key handover as Update, so repeated calls keep targeting the renamed row.
			pkKodeAgen = UpdateRow.KodeAgen
			pkTipeBusHelper = UpdateRow.TipeBusHelper
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If SqlDr IsNot Nothing Then SqlDr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
			SqlCom.Connection.Close()
			SqlCom.Dispose()
		End If

		LastExecutionResult = Result
		Return Result
	End Function

	''' <summary>
	''' Update Data On AgentFee Specified by Filter parameters
	''' </summary>
	''' <returns>ExecutionResult</returns>
	Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim SqlCom As SqlCommand = Nothing
		Dim SqlDr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCom = New SqlCommand
			SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
			SqlCom.CommandType = CommandType.Text
			SqlCom.CommandTimeout = CommandTimeout
			' SetValues is placed after SET exactly as written, e.g. [Sales] = 0, and Filter is
			' placed after WHERE in both statements.
			SqlCom.CommandText = String.Format(FAdministration_AgentFeeUF, Filter, SetValues)
			SqlCom.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_AgentFeeUF, Filter, SetValues)
		End If

		Try
			If SqlTransObj Is Nothing Then
				SqlDr = SqlCom.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
			End If

			Result.IsHasResult = AssignResult(SqlDr)
			SqlDr.Close() : SqlDr = Nothing
			' SUCCESS with IsHasResult False means the filter matched no row, so nothing was
			' updated.
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If SqlDr IsNot Nothing Then SqlDr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
			SqlCom.Connection.Close()
			SqlCom.Dispose()
		End If

		LastExecutionResult = Result
		Return Result
	End Function

	''' <summary>
	''' BulkInsert all Data on InsertRow(s) into AgentFee
	''' </summary>
	''' <returns>ExecutionResult</returns>
	''' <remarks>Must be Adding Rows on "InsertRow(s)"</remarks>
	Public Function BulkInsert() As ExecutionResult
		Dim Result As New ExecutionResult

		Try
			' Columns added without a type default to String; with no column mappings, SqlBulkCopy
			' matches them to the table by position, so both this order and RowArray's order must
			' follow the table's column order.
			Dim dt As New DataTable("Administration_AgentFee")
			dt.Columns.Add("KodeAgen")
			dt.Columns.Add("TipeBusHelper")
			dt.Columns.Add("Komisi")
			dt.Columns.Add("PotonganMakanan")
			dt.Columns.Add("Sales")

			For Each Rowxxx As Administration_AgentFeeRow In InsertRow
				' Each RowArray becomes one DataRow; an empty InsertRow still runs the copy, with
				' zero rows.
				dt.Rows.Add(Rowxxx.RowArray)
			Next

			If SqlTransObj Is Nothing Then
				' The Using blocks close the connection and the bulk copier even when
				' WriteToServer throws.
				Using SqlCon As New SqlClient.SqlConnection(ConnectionString)
					SqlCon.Open()
					Using sqlBulk As SqlClient.SqlBulkCopy = New SqlClient.SqlBulkCopy(SqlCon)
						sqlBulk.DestinationTableName = "Administration_AgentFee"
						sqlBulk.WriteToServer(dt)
					End Using
					dt.Dispose()
					Result.Result = RESULTTYPE.SUCCESS
				End Using
			Else
				' On the transaction path the copy uses the SqlTrans connection and transaction,
				' so it commits or rolls back with the caller's other work.
				Using SqlBulk As SqlClient.SqlBulkCopy = New SqlClient.SqlBulkCopy(SqlTransObj.SqlCon, SqlClient.SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
					SqlBulk.DestinationTableName = "Administration_AgentFee"
					SqlBulk.WriteToServer(dt)
				End Using
				dt.Dispose()
				Result.Result = RESULTTYPE.SUCCESS
			End If
			' InsertRow is cleared only after a successful write, so after a failure the staged
			' rows remain for a retry; Rows and UpdateRow are not touched.
			InsertRow.Clear()

		Catch ex As Exception
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try

		LastExecutionResult = Result
		Return Result
	End Function

	''' <summary>
	''' Checking available keys in AgentFee
	''' </summary>
	''' <returns>Boolean</returns>
	Public Function IsKeyAvailable(ByVal pKodeAgen As String, _
		ByVal pTipeBusHelper As String) As Boolean
		Try
			' Returns True when a row with this key exists, using GetDataByKey, which also
			' replaces Rows and LastExecutionResult; query errors come back from it as FAILED
			' rather than as exceptions, so only errors outside its Try, such as a failed Open,
			' reach the rethrow.
			If GetDataByKey(pKodeAgen, pTipeBusHelper).IsHasResult Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			Throw
		End Try
	End Function

	''' <summary>
	''' Assign Result to AgentFeeRows 
	''' </summary>
	''' <returns>Boolean</returns>
	Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
		' Rows is cleared first, so each call keeps only the rows of the reader's first result
		' set; callers close the reader afterwards.
		Rows.Clear()
		Do While Dr.Read()
			Dim Row As New Administration_AgentFeeRow
			' Ordinal reads tie this method to the column order of the SELECT strings, and key
			' columns are cast without a NULL check.
			Row.KodeAgen = CType(Dr(0), String)
			Row.TipeBusHelper = CType(Dr(1), String)
			If Dr.IsDBNull(2) Then
				Row.Komisi = Nothing
			Else
				' Komisi and Sales are read as Double, and a DBNull becomes Nothing.
				Row.Komisi = CType(Dr(2), System.Double)
			End If
			Row.PotonganMakanan = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
			If Dr.IsDBNull(4) Then
				Row.Sales = Nothing
			Else
				Row.Sales = CType(Dr(4), System.Double)
			End If
			Rows.Add(Row)
		Loop
		' True means at least one row was read; e.g. a reader over an INSERT-only statement yields
		' no rows and returns False.
		If Rows.Count > 0 Then
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Builds a new table from Rows on every read, with Komisi and Sales typed as Decimal, so those
	''' row values are converted to Decimal as they are added.
	''' </summary>
	Public ReadOnly Property Administration_AgentFeeDataTable As DataTable
		Get
			Dim dt As New DataTable("Administration_AgentFee")

			dt.Columns.Add("KodeAgen", GetType(System.String))
			dt.Columns.Add("TipeBusHelper", GetType(System.String))
			dt.Columns.Add("Komisi", GetType(System.Decimal))
			dt.Columns.Add("PotonganMakanan", GetType(System.String))
			dt.Columns.Add("Sales", GetType(System.Decimal))

			For Each Row As Administration_AgentFeeRow In Rows
				Dim NewRow() As Object = New Object() { _
					Row.KodeAgen, _
					Row.TipeBusHelper, _
					Row.Komisi, _
					Row.PotonganMakanan, _
					Row.Sales _
				}
				dt.Rows.Add(NewRow)
			Next

			' PrepareNewColName rebuilds SubColNameList just before it is passed with the table to
			' ReplaceColumnName, so the pairs are current on each read.
			PrepareNewColName()
			Return ReplaceColumnName(dt, SubColNameList)
		End Get
	End Property

	Public Sub PrepareNewColName()
		' Clearing first keeps repeated calls from piling up duplicate pairs; each pair links a
		' column name to its spaced label, e.g. PotonganMakanan to Potongan Makanan.
		Me.SubColNameList.Clear()
		Me.SubColNameList.Add(New SubsColName("KodeAgen", "Kode Agen"))
		Me.SubColNameList.Add(New SubsColName("TipeBusHelper", "Tipe Bus Helper"))
		Me.SubColNameList.Add(New SubsColName("Komisi", "Komisi"))
		Me.SubColNameList.Add(New SubsColName("PotonganMakanan", "Potongan Makanan"))
		Me.SubColNameList.Add(New SubsColName("Sales", "Sales"))
	End Sub

	Public ReadOnly Property Row() As Administration_AgentFeeRow
		Get
			' Returns the first row only; when Rows is empty the List indexer throws
			' ArgumentOutOfRangeException, so check RowCount or the result first.
			Return Rows.Item(0)
		End Get
	End Property

	Public ReadOnly Property RowCount() As Integer
		Get
			' Number of entries in Rows; it is zero after BeginUpdate, Truncate, InsertNoSelect
			' and UpdateNoSelect.
			Return Rows.Count
		End Get
	End Property

End Class
