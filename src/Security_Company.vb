''' <summary>
''' Maps the Security_Company table to in-memory rows and runs its reads and writes as SQL Server
''' text commands. Which constructor ran decides how each data method connects. With a connection
''' string, each call opens its own connection. With an SqlTrans, each call reuses that object's
''' shared command so the work joins its transaction. Most methods pass their reader to
''' AssignResult, which replaces Rows with whatever the statement's SELECT returned, and each
''' records its outcome in LastExecutionResult as well as returning it. Keyed edits take two steps:
''' BeginUpdate remembers the original key and loads UpdateRow, the caller edits UpdateRow, then
''' Update writes it back; batches are queued in InsertRow for BulkInsert.
''' </summary>
Public Class Security_Company
	''' <summary>
	''' Read only on the own-connection path; every data call builds and opens a fresh SqlConnection
	''' from it.
	''' </summary>
	Public ConnectionString As String = ""
	''' <summary>
	''' Passed to ExecuteReader on the own-connection path only. With CloseConnection, closing the
	''' reader also closes the connection it used. Transaction mode ignores it so the shared
	''' connection stays open.
	''' </summary>
	Public CommandBehaviour As System.Data.CommandBehavior = Data.CommandBehavior.CloseConnection
	''' <summary>
	''' Overwritten at the end of every data method, so it reflects only the most recent call. The
	''' early exit in Update is the one path that leaves it untouched.
	''' </summary>
	Public LastExecutionResult As New ExecutionResult
	''' <summary>
	''' Replaced wholesale by AssignResult. After a write method it holds the rows returned by that
	''' statement's embedded SELECT, not the rows from an earlier query.
	''' </summary>
	Public Rows As New Generic.List(Of Security_CompanyRow)
	''' <summary>
	''' Filled by BeginUpdate, edited by the caller, then read field by field by Update to build its
	''' parameters.
	''' </summary>
	Public UpdateRow As New Security_CompanyRow
	''' <summary>
	''' Queue of rows for BulkInsert. It is emptied only after a copy succeeds.
	''' </summary>
	Public InsertRow As New Generic.List(Of Security_CompanyRow)
	''' <summary>
	''' Column-to-header pairs rebuilt by PrepareNewColName each time the DataTable property is
	''' read.
	''' </summary>
	Private SubColNameList As New Generic.List(Of SubsColName)
	''' <summary>
	''' When set, every command runs on SqlTransObj.SqlCmd and this class never closes that
	''' connection. Committing or rolling back is left to whoever owns the SqlTrans.
	''' </summary>
	Private SqlTransObj As SqlTrans
	''' <summary>
	''' Key captured by BeginUpdate. Update matches on this value rather than on
	''' UpdateRow.CompanyCode, which lets the key column itself be changed.
	''' </summary>
	Private pkCompanyCode As String = Nothing

	''' <summary>
	''' The column order in these SELECTs is fixed, and AssignResult and BeginUpdate read by ordinal
	''' 0 to 12, so the three must change together.
	''' </summary>
	Private FSecurity_CompanySA As String = "SELECT [CompanyCode], [CompanyName], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HoldingCompany], [CB], [CO], [MB], [MO] FROM [Security_Company];"
	''' <summary>
	''' String.Format drops the caller's filter text verbatim into {0}. It must be a complete
	''' predicate such as "[HoldingCompany] = 'H1'"; an empty filter leaves a bare WHERE, which SQL
	''' Server rejects, so the call reports FAILED.
	''' </summary>
	Private FSecurity_CompanySAF As String = "SELECT [CompanyCode], [CompanyName], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HoldingCompany], [CB], [CO], [MB], [MO] FROM [Security_Company] WHERE {0};"
	''' <summary>
	''' {0} is the filter and {1} the row count. For example, Filter "[CB] = 'u1'" with NumberOfRows
	''' 5 produces "SELECT TOP 5 ... WHERE [CB] = 'u1';".
	''' </summary>
	Private FSecurity_CompanySAFTOPN As String = "SELECT TOP {1} [CompanyCode], [CompanyName], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HoldingCompany], [CB], [CO], [MB], [MO] FROM [Security_Company] WHERE {0};"
	Private FSecurity_CompanySK As String = "SELECT [CompanyCode], [CompanyName], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HoldingCompany], [CB], [CO], [MB], [MO] FROM [Security_Company] WHERE [CompanyCode] = @pCompanyCode;"
	''' <summary>
	''' The trailing SELECT reads the new row back by the same key, so after Insert the Rows list
	''' holds the row exactly as stored.
	''' </summary>
	Private FSecurity_CompanyI As String = "INSERT INTO [Security_Company] ([CompanyCode], [CompanyName], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HoldingCompany], [CB], [CO], [MB], [MO]) VALUES (@pCompanyCode, @pCompanyName, @pAddress1, @pAddress2, @pPhone1, @pPhone2, @pInfo1, @pInfo2, @pHoldingCompany, @pCB, @pCO, @pMB, @pMO); SELECT [CompanyCode], [CompanyName], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HoldingCompany], [CB], [CO], [MB], [MO] FROM [Security_Company] WHERE [CompanyCode] = @pCompanyCode;"
	''' <summary>
	''' The SELECT runs before the DELETE, so the reader returns the rows as they were, and Rows
	''' ends up holding the deleted record.
	''' </summary>
	Private FSecurity_CompanyD As String = "SELECT [CompanyCode], [CompanyName], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HoldingCompany], [CB], [CO], [MB], [MO] FROM [Security_Company] WHERE [CompanyCode] = @pCompanyCode; DELETE FROM [Security_Company] WHERE [CompanyCode] = @pCompanyCode;"
	''' <summary>
	''' The same predicate fills both {0} slots, so the rows reported are the rows removed.
	''' </summary>
	Private FSecurity_CompanyDF As String = "SELECT [CompanyCode], [CompanyName], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HoldingCompany], [CB], [CO], [MB], [MO] FROM [Security_Company] WHERE {0}; DELETE FROM [Security_Company] WHERE {0};"
	''' <summary>
	''' Produces no result set, so AssignResult reads nothing and Rows ends up empty.
	''' </summary>
	Private FSecurity_CompanyT As String = "TRUNCATE TABLE [Security_Company];"
	Private FSecurity_CompanyU As String = "UPDATE [Security_Company] SET [CompanyCode] = @ppkCompanyCode, [CompanyName] = @pCompanyName, [Address1] = @pAddress1, [Address2] = @pAddress2, [Phone1] = @pPhone1, [Phone2] = @pPhone2, [Info1] = @pInfo1, [Info2] = @pInfo2, [HoldingCompany] = @pHoldingCompany, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [CompanyCode] = @pkCompanyCode; SELECT [CompanyCode], [CompanyName], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HoldingCompany], [CB], [CO], [MB], [MO] FROM [Security_Company] WHERE [CompanyCode] = @ppkCompanyCode;"
	''' <summary>
	''' The SELECT comes before the UPDATE, so Rows receives the matching rows with their pre-update
	''' values. {1} must be raw SET text such as "[Phone1] = '555'".
	''' </summary>
	Private FSecurity_CompanyUF As String = "SELECT [CompanyCode], [CompanyName], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HoldingCompany], [CB], [CO], [MB], [MO] FROM [Security_Company] WHERE {0}; UPDATE [Security_Company] SET {1} WHERE {0};"

	Public ReadOnly Property Row() As Security_CompanyRow
		Get
			' Returns the first loaded row and throws ArgumentOutOfRangeException when Rows is
			' empty, so check RowCount or the result first.
			Return Rows(0)
		End Get
	End Property
	Public ReadOnly Property RowCount() As Integer
		Get
			Return Rows.Count
		End Get
	End Property
	Public ReadOnly Property Security_CompanyDataTable() As System.Data.DataTable
		Get
			' Builds a fresh typed table on every read. Changes made to the returned table never
			' flow back into Rows.
			Dim Result As New System.Data.DataTable("Security_Company")
			Result.Columns.Add("CompanyCode", GetType(System.String))
			Result.Columns.Add("CompanyName", GetType(System.String))
			Result.Columns.Add("Address1", GetType(System.String))
			Result.Columns.Add("Address2", GetType(System.String))
			Result.Columns.Add("Phone1", GetType(System.String))
			Result.Columns.Add("Phone2", GetType(System.String))
			Result.Columns.Add("Info1", GetType(System.String))
			Result.Columns.Add("Info2", GetType(System.String))
			Result.Columns.Add("HoldingCompany", GetType(System.String))
			Result.Columns.Add("CB", GetType(System.String))
			' CO and MO are typed DateTime here, while every other column is a string.
			Result.Columns.Add("CO", GetType(System.DateTime))
			Result.Columns.Add("MB", GetType(System.String))
			Result.Columns.Add("MO", GetType(System.DateTime))

			For Each Row As Security_CompanyRow In Rows
				' Thirteen slots, indexes 0 to 12, filled in the same order the columns were added
				' above. A new column needs a slot here, a column above and an entry in
				' PrepareNewColName.
				Dim NewRow(12) As Object
				NewRow(0) = Row.CompanyCode
				NewRow(1) = Row.CompanyName
				NewRow(2) = Row.Address1
				NewRow(3) = Row.Address2
				NewRow(4) = Row.Phone1
				NewRow(5) = Row.Phone2
				NewRow(6) = Row.Info1
				NewRow(7) = Row.Info2
				NewRow(8) = Row.HoldingCompany
				NewRow(9) = Row.CB
				NewRow(10) = Row.CO
				NewRow(11) = Row.MB
				NewRow(12) = Row.MO
				Result.Rows.Add(NewRow)
			Next

			' The list must be rebuilt before ReplaceColumnName uses it to swap raw column names
			' for display headers such as "Company Code".
			PrepareNewColName()
			Return Common.ReplaceColumnName(Result, SubColNameList)
		End Get
	End Property
	Public Sub PrepareNewColName()
		' Clearing first keeps repeated reads of the DataTable property from piling up duplicate
		' pairs.
		SubColNameList.Clear()
		SubColNameList.Add(New SubsColName("CompanyCode", "Company Code"))
		SubColNameList.Add(New SubsColName("CompanyName", "Company Name"))
		SubColNameList.Add(New SubsColName("Address1", "Address1"))
		SubColNameList.Add(New SubsColName("Address2", "Address2"))
		SubColNameList.Add(New SubsColName("Phone1", "Phone1"))
		SubColNameList.Add(New SubsColName("Phone2", "Phone2"))
		SubColNameList.Add(New SubsColName("Info1", "Info1"))
		SubColNameList.Add(New SubsColName("Info2", "Info2"))
		SubColNameList.Add(New SubsColName("HoldingCompany", "Holding Company"))
		SubColNameList.Add(New SubsColName("CB", "C B"))
		SubColNameList.Add(New SubsColName("CO", "C O"))
		SubColNameList.Add(New SubsColName("MB", "M B"))
		SubColNameList.Add(New SubsColName("MO", "M O"))
	End Sub
	''' <summary>
	''' Selects own-connection mode; SqlTransObj stays Nothing, and every method tests that to pick
	''' its branch.
	''' </summary>
	Public Sub New(ByVal pConnectionString As String)
		ConnectionString = pConnectionString
	End Sub
	''' <summary>
	''' Selects transaction mode. ConnectionString stays empty, so the own-connection branches are
	''' never taken.
	''' </summary>
	Public Sub New(ByRef pSqlTransaction As SqlTrans)
		SqlTransObj = pSqlTransaction
	End Sub
	''' <summary>
	''' Loads every row of the table into Rows. It reports EMPTY when none exist and SUCCESS
	''' otherwise.
	''' </summary>
	Public Function GetData() As ExecutionResult
		Dim Result As New ExecutionResult
		Dim myCommand As SqlClient.SqlCommand = Nothing
		Dim myDataReader As SqlClient.SqlDataReader = Nothing

		' The same two-branch setup repeats in every data method: build a private command, or
		' retarget the shared transaction command.
		If (SqlTransObj Is Nothing) Then
			myCommand = New SqlClient.SqlCommand
			myCommand.Connection = New SqlClient.SqlConnection(ConnectionString)
			myCommand.CommandType = CommandType.Text
			myCommand.CommandTimeout = Common.CommandTimeout
			myCommand.CommandText = FSecurity_CompanySA
			' Open runs outside the Try, so a connection failure raises to the caller instead of
			' coming back as a FAILED result.
			myCommand.Connection.Open()
		Else
			' Only CommandType, timeout and text are reset on the shared command; its connection
			' and transaction stay as the SqlTrans set them.
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_CompanySA
		End If

		Try
			If (SqlTransObj Is Nothing) Then
				' With the default CloseConnection, closing this reader also closes the
				' connection.
				myDataReader = myCommand.ExecuteReader(CommandBehaviour)
			Else
				' The shared command may still carry parameters from an earlier call, so they are
				' cleared even though this query takes none.
				SqlTransObj.SqlCmd.Parameters.Clear()
				myDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If

			' AssignResult replaces Rows before the EMPTY/SUCCESS decision below, which depends on
			' that fresh count.
			Result.IsHasResult = AssignResult(myDataReader)
			myDataReader.Close()
			myDataReader = Nothing
			If (Rows.Count = 0) Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If myDataReader IsNot Nothing Then myDataReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			' This explicit close still matters when the reader was never created, for instance
			' when ExecuteReader threw.
			myCommand.Connection.Close()
			myCommand.Dispose()
		End If

		LastExecutionResult = Result
		Return Result

	End Function
	''' <summary>
	''' Fetches the single row for a company code into Rows. A missing key gives EMPTY, not FAILED.
	''' </summary>
	Public Function GetDataByKey(ByVal pCompanyCode As String) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim myCommand As SqlClient.SqlCommand = Nothing
		Dim myDataReader As SqlClient.SqlDataReader = Nothing

		If (SqlTransObj Is Nothing) Then
			myCommand = New SqlClient.SqlCommand
			myCommand.Connection = New SqlClient.SqlConnection(ConnectionString)
			myCommand.CommandType = CommandType.Text
			myCommand.CommandTimeout = Common.CommandTimeout
			myCommand.CommandText = FSecurity_CompanySK
			myCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_CompanySK
		End If

		Try
			If (SqlTransObj Is Nothing) Then
				' The key is sent as a VarChar parameter, so no quoting of the code is needed.
				myCommand.Parameters.Add("@pCompanyCode", SqlDbType.VarChar)
				myCommand.Parameters(0).Value = pCompanyCode
				myDataReader = myCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pCompanyCode", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = pCompanyCode
				myDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If

			Result.IsHasResult = AssignResult(myDataReader)
			myDataReader.Close()
			myDataReader = Nothing
			If (Rows.Count = 0) Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If myDataReader IsNot Nothing Then myDataReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			myCommand.Connection.Close()
			myCommand.Dispose()
		End If

		LastExecutionResult = Result
		Return Result

	End Function
	''' <summary>
	''' Runs the SELECT with a caller-written WHERE clause. Reporting matches GetData: EMPTY when
	''' nothing matches.
	''' </summary>
	Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim myCommand As SqlClient.SqlCommand = Nothing
		Dim myDataReader As SqlClient.SqlDataReader = Nothing

		If (SqlTransObj Is Nothing) Then
			myCommand = New SqlClient.SqlCommand
			myCommand.Connection = New SqlClient.SqlConnection(ConnectionString)
			myCommand.CommandType = CommandType.Text
			myCommand.CommandTimeout = Common.CommandTimeout
			' The filter is formatted into the text on both branches. Only the transaction branch
			' clears parameters, since the private command starts with none.
			myCommand.CommandText = String.Format(FSecurity_CompanySAF, Filter)
			myCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_CompanySAF, Filter)
		End If
		Try
			If (SqlTransObj Is Nothing) Then
				myDataReader = myCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				myDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If

			Result.IsHasResult = AssignResult(myDataReader)
			myDataReader.Close()
			myDataReader = Nothing
			If (Rows.Count = 0) Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If myDataReader IsNot Nothing Then myDataReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			myCommand.Connection.Close()
			myCommand.Dispose()
		End If

		LastExecutionResult = Result
		Return Result

	End Function
	''' <summary>
	''' A top-N variant of GetDataFilter. With NumberOfRows 0 the query returns nothing and the
	''' result is EMPTY; a negative count is rejected by the server and reports FAILED.
	''' </summary>
	Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim myCommand As SqlClient.SqlCommand = Nothing
		Dim myDataReader As SqlClient.SqlDataReader = Nothing

		If (SqlTransObj Is Nothing) Then
			myCommand = New SqlClient.SqlCommand
			myCommand.Connection = New SqlClient.SqlConnection(ConnectionString)
			myCommand.CommandType = CommandType.Text
			myCommand.CommandTimeout = Common.CommandTimeout
			myCommand.CommandText = String.Format(FSecurity_CompanySAFTOPN, Filter, NumberOfRows)
			myCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_CompanySAFTOPN, Filter, NumberOfRows)
		End If
		Try
			If (SqlTransObj Is Nothing) Then
				myDataReader = myCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				myDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If

			Result.IsHasResult = AssignResult(myDataReader)
			myDataReader.Close()
			myDataReader = Nothing
			If (Rows.Count = 0) Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If myDataReader IsNot Nothing Then myDataReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			myCommand.Connection.Close()
			myCommand.Dispose()
		End If

		LastExecutionResult = Result
		Return Result

	End Function
	''' <summary>
	''' Each argument is typed Object so callers may pass strings, dates or Nothing. Nothing becomes
	''' DBNull.Value, giving a NULL column. For example, passing Nothing for pPhone2 stores NULL
	''' there.
	''' </summary>
	Public Function Insert(ByVal pCompanyCode As Object, ByVal pCompanyName As Object, ByVal pAddress1 As Object, ByVal pAddress2 As Object, ByVal pPhone1 As Object, ByVal pPhone2 As Object, ByVal pInfo1 As Object, ByVal pInfo2 As Object, ByVal pHoldingCompany As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim myCommand As SqlClient.SqlCommand = Nothing
		Dim myDataReader As SqlClient.SqlDataReader = Nothing

		If (SqlTransObj Is Nothing) Then
			myCommand = New SqlClient.SqlCommand
			myCommand.Connection = New SqlClient.SqlConnection(ConnectionString)
			myCommand.CommandType = CommandType.Text
			myCommand.CommandTimeout = Common.CommandTimeout
			myCommand.CommandText = FSecurity_CompanyI
			myCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_CompanyI
		End If

		Try
			If (SqlTransObj Is Nothing) Then
				myCommand.Parameters.Add("@pCompanyCode", SqlDbType.VarChar)
				' IIf evaluates both branches, which is harmless here because neither branch has
				' side effects.
				myCommand.Parameters(0).Value = IIf(pCompanyCode Is Nothing, DBNull.Value, pCompanyCode)
				myCommand.Parameters.Add("@pCompanyName", SqlDbType.VarChar)
				myCommand.Parameters(1).Value = IIf(pCompanyName Is Nothing, DBNull.Value, pCompanyName)
				myCommand.Parameters.Add("@pAddress1", SqlDbType.VarChar)
				myCommand.Parameters(2).Value = IIf(pAddress1 Is Nothing, DBNull.Value, pAddress1)
				myCommand.Parameters.Add("@pAddress2", SqlDbType.VarChar)
				myCommand.Parameters(3).Value = IIf(pAddress2 Is Nothing, DBNull.Value, pAddress2)
				myCommand.Parameters.Add("@pPhone1", SqlDbType.VarChar)
				myCommand.Parameters(4).Value = IIf(pPhone1 Is Nothing, DBNull.Value, pPhone1)
				myCommand.Parameters.Add("@pPhone2", SqlDbType.VarChar)
				myCommand.Parameters(5).Value = IIf(pPhone2 Is Nothing, DBNull.Value, pPhone2)
				myCommand.Parameters.Add("@pInfo1", SqlDbType.VarChar)
				myCommand.Parameters(6).Value = IIf(pInfo1 Is Nothing, DBNull.Value, pInfo1)
				myCommand.Parameters.Add("@pInfo2", SqlDbType.VarChar)
				myCommand.Parameters(7).Value = IIf(pInfo2 Is Nothing, DBNull.Value, pInfo2)
				myCommand.Parameters.Add("@pHoldingCompany", SqlDbType.VarChar)
				myCommand.Parameters(8).Value = IIf(pHoldingCompany Is Nothing, DBNull.Value, pHoldingCompany)
				myCommand.Parameters.Add("@pCB", SqlDbType.VarChar)
				myCommand.Parameters(9).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
				' CO and MO go out as DateTime parameters. A value the server cannot convert makes
				' the command throw and the call report FAILED.
				myCommand.Parameters.Add("@pCO", SqlDbType.DateTime)
				myCommand.Parameters(10).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
				myCommand.Parameters.Add("@pMB", SqlDbType.VarChar)
				myCommand.Parameters(11).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
				myCommand.Parameters.Add("@pMO", SqlDbType.DateTime)
				myCommand.Parameters(12).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
				myDataReader = myCommand.ExecuteReader(CommandBehaviour)
			Else
				' Parameters are added in the same order as on the private branch, so index n
				' refers to the same field in both.
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pCompanyCode", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pCompanyCode Is Nothing, DBNull.Value, pCompanyCode)
				SqlTransObj.SqlCmd.Parameters.Add("@pCompanyName", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pCompanyName Is Nothing, DBNull.Value, pCompanyName)
				SqlTransObj.SqlCmd.Parameters.Add("@pAddress1", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pAddress1 Is Nothing, DBNull.Value, pAddress1)
				SqlTransObj.SqlCmd.Parameters.Add("@pAddress2", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pAddress2 Is Nothing, DBNull.Value, pAddress2)
				SqlTransObj.SqlCmd.Parameters.Add("@pPhone1", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pPhone1 Is Nothing, DBNull.Value, pPhone1)
				SqlTransObj.SqlCmd.Parameters.Add("@pPhone2", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pPhone2 Is Nothing, DBNull.Value, pPhone2)
				SqlTransObj.SqlCmd.Parameters.Add("@pInfo1", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pInfo1 Is Nothing, DBNull.Value, pInfo1)
				SqlTransObj.SqlCmd.Parameters.Add("@pInfo2", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pInfo2 Is Nothing, DBNull.Value, pInfo2)
				SqlTransObj.SqlCmd.Parameters.Add("@pHoldingCompany", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pHoldingCompany Is Nothing, DBNull.Value, pHoldingCompany)
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
				SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
				SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
				myDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If

			' Rows now holds the row read back from the database. SUCCESS is set without checking
			' the row count, because a failed insert, such as a duplicate key, already threw.
			Result.IsHasResult = AssignResult(myDataReader)
			myDataReader.Close()
			myDataReader = Nothing
			Result.Result = RESULTTYPE.SUCCESS

		Catch ex As Exception
			If myDataReader IsNot Nothing Then myDataReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			myCommand.Connection.Close()
			myCommand.Dispose()
		End If

		LastExecutionResult = Result
		Return Result

	End Function
	''' <summary>
	''' Deletes one company by key and leaves the deleted row in Rows. SUCCESS is reported even when
	''' no row matched; IsHasResult tells whether anything was removed.
	''' </summary>
	Public Function DeleteByKey(ByVal pCompanyCode As String) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim myCommand As SqlClient.SqlCommand = Nothing
		Dim myDataReader As SqlClient.SqlDataReader = Nothing

		If (SqlTransObj Is Nothing) Then
			myCommand = New SqlClient.SqlCommand
			myCommand.Connection = New SqlClient.SqlConnection(ConnectionString)
			myCommand.CommandType = CommandType.Text
			myCommand.CommandTimeout = Common.CommandTimeout
			myCommand.CommandText = FSecurity_CompanyD
			myCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_CompanyD
		End If

		Try
			If (SqlTransObj Is Nothing) Then
				myCommand.Parameters.Add("@pCompanyCode", SqlDbType.VarChar)
				myCommand.Parameters(0).Value = pCompanyCode
				myDataReader = myCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pCompanyCode", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = pCompanyCode
				myDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If

			Result.IsHasResult = AssignResult(myDataReader)
			myDataReader.Close()
			myDataReader = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If myDataReader IsNot Nothing Then myDataReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			myCommand.Connection.Close()
			myCommand.Dispose()
		End If

		LastExecutionResult = Result
		Return Result

	End Function
	''' <summary>
	''' Deletes every row matching a raw WHERE predicate, and Rows receives those rows as they were
	''' before removal. With a predicate like "1=1" it removes everything.
	''' </summary>
	Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim myCommand As SqlClient.SqlCommand = Nothing
		Dim myDataReader As SqlClient.SqlDataReader = Nothing

		If (SqlTransObj Is Nothing) Then
			myCommand = New SqlClient.SqlCommand
			myCommand.Connection = New SqlClient.SqlConnection(ConnectionString)
			myCommand.CommandType = CommandType.Text
			myCommand.CommandTimeout = Common.CommandTimeout
			myCommand.CommandText = String.Format(FSecurity_CompanyDF, Filter)
			myCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_CompanyDF, Filter)
		End If

		Try
			If (SqlTransObj Is Nothing) Then
				myDataReader = myCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				myDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If

			' IsHasResult is True only when the predicate matched at least one row.
			Result.IsHasResult = AssignResult(myDataReader)
			myDataReader.Close()
			myDataReader = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If myDataReader IsNot Nothing Then myDataReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			myCommand.Connection.Close()
			myCommand.Dispose()
		End If

		LastExecutionResult = Result
		Return Result

	End Function
	''' <summary>
	''' Empties the whole table in one statement. In transaction mode it runs inside the shared
	''' transaction like the other commands.
	''' </summary>
	Public Function Truncate() As ExecutionResult
		Dim Result As New ExecutionResult
		Dim myCommand As SqlClient.SqlCommand = Nothing
		Dim myDataReader As SqlClient.SqlDataReader = Nothing

		If (SqlTransObj Is Nothing) Then
			myCommand = New SqlClient.SqlCommand
			myCommand.Connection = New SqlClient.SqlConnection(ConnectionString)
			myCommand.CommandType = CommandType.Text
			myCommand.CommandTimeout = Common.CommandTimeout
			myCommand.CommandText = FSecurity_CompanyT
			myCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_CompanyT
		End If

		Try
			If (SqlTransObj Is Nothing) Then
				myDataReader = myCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				myDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If

			' Called for uniformity with the other methods. It clears Rows, so Rows and
			' IsHasResult are empty and False afterwards.
			Result.IsHasResult = AssignResult(myDataReader)
			myDataReader.Close()
			myDataReader = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If myDataReader IsNot Nothing Then myDataReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			myCommand.Connection.Close()
			myCommand.Dispose()
		End If

		LastExecutionResult = Result
		Return Result

	End Function
	''' <summary>
	''' First step of a keyed edit. It remembers the key, loads the current row into UpdateRow and
	''' empties Rows. The caller then changes UpdateRow and calls Update.
	''' </summary>
	Public Function BeginUpdate(ByVal pCompanyCode As String) As ExecutionResult
		' The key is stored before the query, so Update will target it even if this lookup
		' returned EMPTY or FAILED.
		pkCompanyCode = pCompanyCode
		Dim Result As New ExecutionResult
		Dim myCommand As SqlClient.SqlCommand = Nothing
		Dim myDataReader As SqlClient.SqlDataReader = Nothing

		If (SqlTransObj Is Nothing) Then
			myCommand = New SqlClient.SqlCommand
			myCommand.Connection = New SqlClient.SqlConnection(ConnectionString)
			myCommand.CommandType = CommandType.Text
			myCommand.CommandTimeout = Common.CommandTimeout
			myCommand.CommandText = FSecurity_CompanySK
			myCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_CompanySK
		End If

		Try
			If (SqlTransObj Is Nothing) Then
				myCommand.Parameters.Add("@pCompanyCode", SqlDbType.VarChar)
				myCommand.Parameters(0).Value = pCompanyCode
				myDataReader = myCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pCompanyCode", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = pCompanyCode
				myDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If

			' Rows is cleared and UpdateRow replaced, so fields from a previous edit cannot leak
			' into this one.
			Rows.Clear()
			UpdateRow = New Security_CompanyRow
			' Stays EMPTY unless the loop below reads at least one row.
			Result.Result = RESULTTYPE.EMPTY
			' If several rows came back, each overwrites UpdateRow and the last one wins.
			While myDataReader.Read
				UpdateRow.CompanyCode = CType(myDataReader.Item(0), String)
				UpdateRow.CompanyName = CType(myDataReader.Item(1), String)
				UpdateRow.Address1 = CType(IIf(myDataReader.IsDBNull(2), Nothing, myDataReader.Item(2)), String)
				UpdateRow.Address2 = CType(IIf(myDataReader.IsDBNull(3), Nothing, myDataReader.Item(3)), String)
				UpdateRow.Phone1 = CType(IIf(myDataReader.IsDBNull(4), Nothing, myDataReader.Item(4)), String)
				UpdateRow.Phone2 = CType(IIf(myDataReader.IsDBNull(5), Nothing, myDataReader.Item(5)), String)
				UpdateRow.Info1 = CType(IIf(myDataReader.IsDBNull(6), Nothing, myDataReader.Item(6)), String)
				UpdateRow.Info2 = CType(IIf(myDataReader.IsDBNull(7), Nothing, myDataReader.Item(7)), String)
				UpdateRow.HoldingCompany = CType(IIf(myDataReader.IsDBNull(8), Nothing, myDataReader.Item(8)), String)
				' CB and CO, like CompanyCode and CompanyName above, are cast without a DBNull
				' check. A NULL in any of them throws here and the call reports FAILED.
				UpdateRow.CB = CType(myDataReader.Item(9), String)
				UpdateRow.CO = CType(myDataReader.Item(10), Date?)
				UpdateRow.MB = CType(IIf(myDataReader.IsDBNull(11), Nothing, myDataReader.Item(11)), String)
				' MO is assigned straight from IIf without CType, relying on late-bound
				' conversion; a NULL becomes Nothing.
				UpdateRow.MO = IIf(myDataReader.IsDBNull(12), Nothing, myDataReader.Item(12))
				Result.Result = RESULTTYPE.SUCCESS
			End While

			myDataReader.Close()
			myDataReader = Nothing

		Catch ex As Exception
			If myDataReader IsNot Nothing Then myDataReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			myCommand.Connection.Close()
			myCommand.Dispose()
		End If

		LastExecutionResult = Result
		Return Result

	End Function
	''' <summary>
	''' Second step of a keyed edit. It writes every field of UpdateRow to the row found by
	''' pkCompanyCode, then reads the result back into Rows.
	''' </summary>
	Public Function Update() As ExecutionResult
		' In Visual Basic, a string equal to Nothing also matches "", so an empty key skips the
		' update just like a missing one.
		If pkCompanyCode = Nothing Then
			' Returns a default ExecutionResult without touching the database or
			' LastExecutionResult, so callers can tell it apart from a real run.
			Return New ExecutionResult
		End If
		Dim Result As New ExecutionResult
		Dim myCommand As SqlClient.SqlCommand = Nothing
		Dim myDataReader As SqlClient.SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			myCommand = New SqlClient.SqlCommand
			myCommand.Connection = New SqlClient.SqlConnection(ConnectionString)
			myCommand.CommandType = CommandType.Text
			myCommand.CommandTimeout = Common.CommandTimeout
			myCommand.CommandText = FSecurity_CompanyU
			myCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_CompanyU
		End If

		Try
			If (SqlTransObj Is Nothing) Then
				Me.GetDataByKey(pkCompanyCode)
				myCommand.Parameters.Add("@pkCompanyCode", SqlDbType.VarChar)
				' Parameter 0 is the remembered original key and parameter 1 the key in UpdateRow.
				' For example, BeginUpdate("A01") followed by UpdateRow.CompanyCode = "A02"
				' renames A01 to A02.
				myCommand.Parameters(0).Value = pkCompanyCode
				myCommand.Parameters.Add("@ppkCompanyCode", SqlDbType.VarChar)
				myCommand.Parameters(1).Value = UpdateRow.CompanyCode
				myCommand.Parameters.Add("@pCompanyName", SqlDbType.VarChar)
				' CompanyName, CB and CO are passed as-is without mapping to DBNull, unlike the
				' optional columns. They are expected to hold values, matching how they are read
				' back.
				myCommand.Parameters(2).Value = UpdateRow.CompanyName
				myCommand.Parameters.Add("@pAddress1", SqlDbType.VarChar)
				myCommand.Parameters(3).Value = IIf(UpdateRow.Address1 Is Nothing, DBNull.Value, UpdateRow.Address1)
				myCommand.Parameters.Add("@pAddress2", SqlDbType.VarChar)
				myCommand.Parameters(4).Value = IIf(UpdateRow.Address2 Is Nothing, DBNull.Value, UpdateRow.Address2)
				myCommand.Parameters.Add("@pPhone1", SqlDbType.VarChar)
				myCommand.Parameters(5).Value = IIf(UpdateRow.Phone1 Is Nothing, DBNull.Value, UpdateRow.Phone1)
				myCommand.Parameters.Add("@pPhone2", SqlDbType.VarChar)
				myCommand.Parameters(6).Value = IIf(UpdateRow.Phone2 Is Nothing, DBNull.Value, UpdateRow.Phone2)
				myCommand.Parameters.Add("@pInfo1", SqlDbType.VarChar)
				myCommand.Parameters(7).Value = IIf(UpdateRow.Info1 Is Nothing, DBNull.Value, UpdateRow.Info1)
				myCommand.Parameters.Add("@pInfo2", SqlDbType.VarChar)
				myCommand.Parameters(8).Value = IIf(UpdateRow.Info2 Is Nothing, DBNull.Value, UpdateRow.Info2)
				myCommand.Parameters.Add("@pHoldingCompany", SqlDbType.VarChar)
				myCommand.Parameters(9).Value = IIf(UpdateRow.HoldingCompany Is Nothing, DBNull.Value, UpdateRow.HoldingCompany)
				myCommand.Parameters.Add("@pCB", SqlDbType.VarChar)
				myCommand.Parameters(10).Value = UpdateRow.CB
				myCommand.Parameters.Add("@pCO", SqlDbType.DateTime)
				myCommand.Parameters(11).Value = UpdateRow.CO
				myCommand.Parameters.Add("@pMB", SqlDbType.VarChar)
				myCommand.Parameters(12).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				myCommand.Parameters.Add("@pMO", SqlDbType.DateTime)
				myCommand.Parameters(13).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				myDataReader = myCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pkCompanyCode", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = pkCompanyCode
				SqlTransObj.SqlCmd.Parameters.Add("@ppkCompanyCode", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.CompanyCode
				SqlTransObj.SqlCmd.Parameters.Add("@pCompanyName", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.CompanyName
				SqlTransObj.SqlCmd.Parameters.Add("@pAddress1", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.Address1 Is Nothing, DBNull.Value, UpdateRow.Address1)
				SqlTransObj.SqlCmd.Parameters.Add("@pAddress2", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.Address2 Is Nothing, DBNull.Value, UpdateRow.Address2)
				SqlTransObj.SqlCmd.Parameters.Add("@pPhone1", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.Phone1 Is Nothing, DBNull.Value, UpdateRow.Phone1)
				SqlTransObj.SqlCmd.Parameters.Add("@pPhone2", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.Phone2 Is Nothing, DBNull.Value, UpdateRow.Phone2)
				SqlTransObj.SqlCmd.Parameters.Add("@pInfo1", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.Info1 Is Nothing, DBNull.Value, UpdateRow.Info1)
				SqlTransObj.SqlCmd.Parameters.Add("@pInfo2", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.Info2 Is Nothing, DBNull.Value, UpdateRow.Info2)
				SqlTransObj.SqlCmd.Parameters.Add("@pHoldingCompany", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.HoldingCompany Is Nothing, DBNull.Value, UpdateRow.HoldingCompany)
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(10).Value = UpdateRow.CB
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(11).Value = UpdateRow.CO
				SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				myDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If

			' The embedded SELECT uses the new key, so Rows holds the updated row, or nothing if
			' no row had the original key.
			Result.IsHasResult = AssignResult(myDataReader)
			myDataReader.Close()
			myDataReader = Nothing
			' The remembered key moves to the new value, so a second Update call after further
			' edits targets the renamed row.
			pkCompanyCode = UpdateRow.CompanyCode

			Result.Result = RESULTTYPE.SUCCESS

		Catch ex As Exception
			If myDataReader IsNot Nothing Then myDataReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			myCommand.Connection.Close()
			myCommand.Dispose()
		End If

		LastExecutionResult = Result
		Return Result

	End Function
	''' <summary>
	''' Applies a raw SET clause to every row matching a raw predicate. For example, Filter
	''' "[HoldingCompany] = 'H1'" with SetValues "[Info1] = 'x'" updates those rows. Rows receives
	''' their values before the change.
	''' </summary>
	Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim myCommand As SqlClient.SqlCommand = Nothing
		Dim myDataReader As SqlClient.SqlDataReader = Nothing

		If (SqlTransObj Is Nothing) Then
			myCommand = New SqlClient.SqlCommand
			myCommand.Connection = New SqlClient.SqlConnection(ConnectionString)
			myCommand.CommandType = CommandType.Text
			myCommand.CommandTimeout = Common.CommandTimeout
			' Filter fills {0}, used twice, and SetValues fills {1}; String.Format does not
			' reinterpret braces inside the arguments.
			myCommand.CommandText = String.Format(FSecurity_CompanyUF, Filter, SetValues)
			myCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_CompanyUF, Filter, SetValues)
		End If

		Try
			If (SqlTransObj Is Nothing) Then
				myDataReader = myCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				myDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If

			Result.IsHasResult = AssignResult(myDataReader)
			myDataReader.Close()
			myDataReader = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If myDataReader IsNot Nothing Then myDataReader.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			myCommand.Connection.Close()
			myCommand.Dispose()
		End If

		LastExecutionResult = Result
		Return Result

	End Function
	''' <summary>
	''' Copies every queued InsertRow entry to the table with SqlBulkCopy instead of row-by-row
	''' INSERTs. Rows is neither read nor changed.
	''' </summary>
	Public Function BulkInsert() As ExecutionResult
		Dim Result As New ExecutionResult
		Try
			Dim dtSource As New System.Data.DataTable("Security_Company")
			' The columns are untyped and added in table order. SqlBulkCopy with no column
			' mappings matches columns by position, so this order must match the table.
			dtSource.Columns.Add("CompanyCode")
			dtSource.Columns.Add("CompanyName")
			dtSource.Columns.Add("Address1")
			dtSource.Columns.Add("Address2")
			dtSource.Columns.Add("Phone1")
			dtSource.Columns.Add("Phone2")
			dtSource.Columns.Add("Info1")
			dtSource.Columns.Add("Info2")
			dtSource.Columns.Add("HoldingCompany")
			dtSource.Columns.Add("CB")
			dtSource.Columns.Add("CO")
			dtSource.Columns.Add("MB")
			dtSource.Columns.Add("MO")

			For Each r As Security_CompanyRow In InsertRow
				' Each row supplies its values as an array that fills these columns by position.
				dtSource.Rows.Add(r.RowArray)
			Next

			If SqlTransObj Is Nothing Then
				Using sqlConn As New SqlClient.SqlConnection(ConnectionString)
					sqlConn.Open()
					Using bc As New SqlClient.SqlBulkCopy(sqlConn)
						bc.DestinationTableName = "Security_Company"
						' The copy is committed by the bulk operation itself, and the Using blocks
						' close the copier and the connection even on error.
						bc.WriteToServer(dtSource)
					End Using
					dtSource.Dispose()
					Result.Result = RESULTTYPE.SUCCESS
				End Using
			Else
				' Supplying SqlTrn makes the copy part of the shared transaction, so a later
				' rollback also undoes these rows.
				Using bc As New SqlClient.SqlBulkCopy(SqlTransObj.SqlCon, SqlClient.SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
					bc.DestinationTableName = "Security_Company"
					bc.WriteToServer(dtSource)
				End Using
				dtSource.Dispose()
				Result.Result = RESULTTYPE.SUCCESS
			End If
			' Reached only when the copy succeeded. After a failure the queue keeps its rows so
			' the caller can retry or inspect them.
			InsertRow.Clear()

		Catch ex As Exception
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try

		LastExecutionResult = Result
		Return Result

	End Function
	''' <summary>
	''' Returns True when a row with this code already exists; here "available" means present. The
	''' GetDataByKey call also replaces Rows and LastExecutionResult.
	''' </summary>
	Public Function IsKeyAvailable(ByVal pCompanyCode As String) As Boolean
		Try
			If Me.GetDataByKey(pCompanyCode).IsHasResult Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			' Rethrowing keeps the original stack trace. Lookup errors are mostly already absorbed
			' by GetDataByKey's own catch.
			Throw
		End Try
	End Function
	''' <summary>
	''' Shared reader-to-list mapping used by almost every method. It discards the old Rows, appends
	''' one row per record, and returns True when at least one record was read.
	''' </summary>
	Public Function AssignResult(ByVal Dr As SqlClient.SqlDataReader) As Boolean
		Rows.Clear()
		While Dr.Read
			Dim NewRow As New Security_CompanyRow
			' Ordinals 0 to 12 follow the SELECT column order in the query templates above.
			' Reordering a template without changing this mapping would put values into the wrong
			' fields.
			NewRow.CompanyCode = CType(Dr.Item(0), String)
			NewRow.CompanyName = CType(Dr.Item(1), String)
			NewRow.Address1 = CType(IIf(Dr.IsDBNull(2), Nothing, Dr.Item(2)), String)
			NewRow.Address2 = CType(IIf(Dr.IsDBNull(3), Nothing, Dr.Item(3)), String)
			NewRow.Phone1 = CType(IIf(Dr.IsDBNull(4), Nothing, Dr.Item(4)), String)
			NewRow.Phone2 = CType(IIf(Dr.IsDBNull(5), Nothing, Dr.Item(5)), String)
			NewRow.Info1 = CType(IIf(Dr.IsDBNull(6), Nothing, Dr.Item(6)), String)
			NewRow.Info2 = CType(IIf(Dr.IsDBNull(7), Nothing, Dr.Item(7)), String)
			NewRow.HoldingCompany = CType(IIf(Dr.IsDBNull(8), Nothing, Dr.Item(8)), String)
			NewRow.CB = CType(Dr.Item(9), String)
			NewRow.CO = CType(Dr.Item(10), Date?)
			NewRow.MB = CType(IIf(Dr.IsDBNull(11), Nothing, Dr.Item(11)), String)
			' MO is assigned straight from IIf, leaving Nothing for a NULL column, while CO just
			' above must hold a value.
			NewRow.MO = IIf(Dr.IsDBNull(12), Nothing, Dr.Item(12))
			Rows.Add(NewRow)
		End While
		' The Boolean result becomes IsHasResult in the callers, while their EMPTY/SUCCESS status
		' comes from Rows.Count.
		If Rows.Count > 0 Then
			Return True
		Else
			Return False
		End If

	End Function
End Class
