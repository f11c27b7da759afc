Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

''' <summary>
''' Data access wrapper for the Security_MobileLogin table. The constructor fixes one of two modes.
''' With a connection string, each operation opens its own connection and closes it afterwards. With
''' a SqlTrans, every operation reuses that object's shared command, so its statements join that
''' transaction, and nothing here opens, closes, commits or rolls it back. Query methods refill Rows
''' from the returned result and store their outcome in LastExecutionResult as well as returning it.
''' </summary>
Public Class Security_MobileLogin
	Public ConnectionString As String = ""
	''' <summary>
	''' Passed to ExecuteReader only in connection-string mode. With CloseConnection, closing the
	''' reader also closes the connection the method opened.
	''' </summary>
	Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
	''' <summary>
	''' Replaced at the end of each database method except an Update that returns early. It includes
	''' the internal GetDataByKey calls made by Update and IsKeyAvailable, so those calls overwrite
	''' it too.
	''' </summary>
	Public LastExecutionResult As ExecutionResult = New ExecutionResult
	''' <summary>
	''' Filled by AssignResult from the first result set of the latest query. BeginUpdate empties it
	''' and loads UpdateRow instead.
	''' </summary>
	Public Rows As List(Of Security_MobileLoginRow) = New List(Of Security_MobileLoginRow)
	''' <summary>
	''' Shortcut to the first loaded row. When Rows is empty, indexing position 0 throws
	''' ArgumentOutOfRangeException, so check RowCount first.
	''' </summary>
	Public ReadOnly Property Row As Security_MobileLoginRow
		Get
			Return Rows(0)
		End Get
	End Property
	Public ReadOnly Property RowCount As Integer
		Get
			Return Rows.Count
		End Get
	End Property
	''' <summary>
	''' Builds a new DataTable from Rows on every read, so a table already returned does not follow
	''' later changes to Rows. Columns are typed Integer, String and Date in the same order as the
	''' values added per row below, then renamed through the caption list.
	''' </summary>
	Public ReadOnly Property Security_MobileLoginDataTable As DataTable
		Get
			Dim r As DataTable = New DataTable("Security_MobileLogin")
			r.Columns.Add("Id", GetType(Integer))
			r.Columns.Add("UserId", GetType(String))
			r.Columns.Add("UserProfileId", GetType(String))
			r.Columns.Add("LoginDate", GetType(Date))
			r.Columns.Add("Latitude", GetType(String))
			r.Columns.Add("Longitude", GetType(String))
			For Each x As Security_MobileLoginRow In Rows
				r.Rows.Add(New Object() {x.Id, x.UserId, x.UserProfileId, x.LoginDate, x.Latitude, x.Longitude})
			Next
			' Rebuilds the caption list right before use, so the renaming always sees exactly
			' these six pairs.
			PrepareNewColName()
			Return Common.ReplaceColumnName(r, SubColNameList)
		End Get
	End Property
	''' <summary>
	''' Working copy for the BeginUpdate and Update pair. BeginUpdate loads it from the database,
	''' the caller edits its fields, and Update writes all five data columns from it.
	''' </summary>
	Public UpdateRow As Security_MobileLoginRow = New Security_MobileLoginRow
	''' <summary>
	''' Queue of rows for BulkInsert. It is cleared only after a successful copy, so a failed batch
	''' stays queued.
	''' </summary>
	Public InsertRow As List(Of Security_MobileLoginRow) = New List(Of Security_MobileLoginRow)
	Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)
	Private SqlTransObj As SqlTrans
	''' <summary>
	''' Key remembered by BeginUpdate for Update. The value 0 doubles as "no update started",
	''' because Update checks it against Nothing.
	''' </summary>
	Private pkId As Integer = 0

	''' <summary>
	''' Pairs each column name with a spaced heading, for example UserId with "User Id". Clear comes
	''' first so repeated reads of the table property do not pile up duplicate pairs.
	''' </summary>
	Public Sub PrepareNewColName()
		SubColNameList.Clear()
		SubColNameList.Add(New SubsColName("Id", "Id"))
		SubColNameList.Add(New SubsColName("UserId", "User Id"))
		SubColNameList.Add(New SubsColName("UserProfileId", "User Profile Id"))
		SubColNameList.Add(New SubsColName("LoginDate", "Login Date"))
		SubColNameList.Add(New SubsColName("Latitude", "Latitude"))
		SubColNameList.Add(New SubsColName("Longitude", "Longitude"))
	End Sub
	Public Sub New(ByVal pConnectionString As String)
		ConnectionString = pConnectionString
	End Sub
	''' <summary>
	''' In this mode ConnectionString stays empty. Every method works through SqlTransObj.SqlCmd,
	''' and BulkInsert also uses its SqlCon and SqlTrn.
	''' </summary>
	Public Sub New(ByRef pSqlTransaction As SqlTrans)
		SqlTransObj = pSqlTransaction
	End Sub

	Private FSecurity_MobileLoginSA As String = "SELECT [Id], [UserId], [UserProfileId], [LoginDate], [Latitude], [Longitude] FROM [Security_MobileLogin];"
	'Select All
	Public Function GetData() As ExecutionResult
		' Loads every row of the table into Rows. Result is EMPTY when the table has none and
		' SUCCESS otherwise; three stored logins give Rows.Count = 3 and SUCCESS. Exceptions
		' inside the Try are caught, their message kept in MessageException and Result set to
		' FAILED, so callers must inspect the result rather than rely on exceptions.
		Dim r As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing
		' The connection is opened outside the Try. A failure to open it propagates as an
		' exception instead of becoming a FAILED result.
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			' In transaction mode type, timeout and text are rewritten on the shared command each
			' call, because the previous call left its own statement there.
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = FSecurity_MobileLoginSA
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_MobileLoginSA
		End If
		Try
			If SqlTransObj Is Nothing Then
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				' The shared command still carries the parameters of the previous statement on the
				' transaction. Clearing them keeps stale values out of this batch.
				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			' AssignResult reads only the first result set, replaces Rows, and returns True when
			' at least one row arrived.
			r.IsHasResult = AssignResult(Dr)
			Dr.Close() : Dr = Nothing
			If Rows.Count = 0 Then r.Result = RESULTTYPE.EMPTY Else r.Result = RESULTTYPE.SUCCESS
		Catch Ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			r.MessageException = Ex.Message
			r.Result = RESULTTYPE.FAILED
		End Try
		' Only the connection opened by this method is closed. In transaction mode the shared
		' connection stays open for the next statement.
		If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
		LastExecutionResult = r
		Return r
	End Function

	''' <summary>
	''' Used by both GetDataByKey and BeginUpdate, so changing its column list changes what both
	''' load.
	''' </summary>
	Private FSecurity_MobileLoginSK As String = "SELECT [Id], [UserId], [UserProfileId], [LoginDate], [Latitude], [Longitude] FROM [Security_MobileLogin] WHERE [Id] = @pId;"
	'Select by Primary Key
	Public Function GetDataByKey(ByVal pId As Integer) As ExecutionResult
		' Loads the row whose Id equals pId, sent as a typed Int parameter. A missing key leaves
		' Rows empty and Result EMPTY.
		Dim r As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = FSecurity_MobileLoginSK
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_MobileLoginSK
		End If
		Try
			If SqlTransObj Is Nothing Then
				' In connection-string mode the command is new, so its parameter collection starts
				' empty and index 0 is the parameter just added.
				cmd.Parameters.Add("@pId", SqlDbType.Int)
				cmd.Parameters(0).Value = pId
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(0).Value = pId
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			r.IsHasResult = AssignResult(Dr)
			Dr.Close() : Dr = Nothing
			If Rows.Count = 0 Then r.Result = RESULTTYPE.EMPTY Else r.Result = RESULTTYPE.SUCCESS
		Catch Ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			r.MessageException = Ex.Message
			r.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
		LastExecutionResult = r
		Return r
	End Function

	Private FSecurity_MobileLoginSAF As String = "SELECT [Id], [UserId], [UserProfileId], [LoginDate], [Latitude], [Longitude] FROM [Security_MobileLogin] WHERE {0};"
	'Select All with Filter
	Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
		' Filter is inserted verbatim as the WHERE clause, so it must be a complete SQL predicate
		' with its literals quoted. An empty Filter produces "WHERE ;", which the server rejects,
		' and the call ends as FAILED. To read everything, use GetData or a predicate such as 1=1.
		Dim r As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = String.Format(FSecurity_MobileLoginSAF, Filter)
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_MobileLoginSAF, Filter)
		End If
		Try
			If SqlTransObj Is Nothing Then
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			r.IsHasResult = AssignResult(Dr)
			Dr.Close() : Dr = Nothing
			If Rows.Count = 0 Then r.Result = RESULTTYPE.EMPTY Else r.Result = RESULTTYPE.SUCCESS
		Catch Ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			r.MessageException = Ex.Message
			r.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
		LastExecutionResult = r
		Return r
	End Function

	Private FSecurity_MobileLoginSAFTOPN As String = "SELECT TOP {1} [Id], [UserId], [UserProfileId], [LoginDate], [Latitude], [Longitude] FROM [Security_MobileLogin] WHERE {0};"
	'Select All Top n with Filter
	Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
		' Works like GetDataFilter but is capped by TOP. Filter "UserId = 'a'" with NumberOfRows 5
		' becomes "SELECT TOP 5 ... WHERE UserId = 'a';". NumberOfRows 0 returns no rows and
		' Result EMPTY, while a negative count is rejected by the server and ends as FAILED.
		Dim r As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			' The template takes Filter at {0} and NumberOfRows at {1}, so the argument order here
			' must follow it.
			cmd.CommandText = String.Format(FSecurity_MobileLoginSAFTOPN, Filter, NumberOfRows)
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_MobileLoginSAFTOPN, Filter, NumberOfRows)
		End If
		Try
			If SqlTransObj Is Nothing Then
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			r.IsHasResult = AssignResult(Dr)
			Dr.Close() : Dr = Nothing
			If Rows.Count = 0 Then r.Result = RESULTTYPE.EMPTY Else r.Result = RESULTTYPE.SUCCESS
		Catch Ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			r.MessageException = Ex.Message
			r.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
		LastExecutionResult = r
		Return r
	End Function

	''' <summary>
	''' The batch inserts without Id, letting the server assign it, then selects the new row by
	''' SCOPE_IDENTITY. That way Rows receives the stored record together with its generated Id.
	''' </summary>
	Private FSecurity_MobileLoginI As String = "INSERT INTO [Security_MobileLogin] ([UserId], [UserProfileId], [LoginDate], [Latitude], [Longitude]) VALUES (@pUserId, @pUserProfileId, @pLoginDate, @pLatitude, @pLongitude); SELECT [Id], [UserId], [UserProfileId], [LoginDate], [Latitude], [Longitude] FROM [Security_MobileLogin] WHERE [Id] = SCOPE_IDENTITY();"
	'Insert
	Public Function Insert(ByVal pUserId As Object, ByVal pUserProfileId As Object, ByVal pLoginDate As Object, ByVal pLatitude As Object, ByVal pLongitude As Object) As ExecutionResult
		' Inserts one row. Each argument that is Nothing is sent as DBNull, so that column is
		' stored as NULL. Result is SUCCESS whenever the batch runs, and the read-back row,
		' including its Id, is then available as Row.
		Dim r As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = FSecurity_MobileLoginI
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_MobileLoginI
		End If
		Try
			If SqlTransObj Is Nothing Then
				cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
				' Values are set by index right after each Add, so the Adds must keep this order;
				' reordering them would put values under the wrong parameter names.
				cmd.Parameters(0).Value = IIf(pUserId Is Nothing, DBNull.Value, pUserId)
				cmd.Parameters.Add("@pUserProfileId", SqlDbType.VarChar)
				cmd.Parameters(1).Value = IIf(pUserProfileId Is Nothing, DBNull.Value, pUserProfileId)
				cmd.Parameters.Add("@pLoginDate", SqlDbType.DateTime)
				' LoginDate is sent as DateTime. A value the provider cannot convert makes
				' ExecuteReader throw, and the call ends as FAILED.
				cmd.Parameters(2).Value = IIf(pLoginDate Is Nothing, DBNull.Value, pLoginDate)
				cmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
				cmd.Parameters(3).Value = IIf(pLatitude Is Nothing, DBNull.Value, pLatitude)
				cmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
				cmd.Parameters(4).Value = IIf(pLongitude Is Nothing, DBNull.Value, pLongitude)
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pUserId Is Nothing, DBNull.Value, pUserId)
				SqlTransObj.SqlCmd.Parameters.Add("@pUserProfileId", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pUserProfileId Is Nothing, DBNull.Value, pUserProfileId)
				SqlTransObj.SqlCmd.Parameters.Add("@pLoginDate", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pLoginDate Is Nothing, DBNull.Value, pLoginDate)
				SqlTransObj.SqlCmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pLatitude Is Nothing, DBNull.Value, pLatitude)
				SqlTransObj.SqlCmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pLongitude Is Nothing, DBNull.Value, pLongitude)
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			r.IsHasResult = AssignResult(Dr)
			Dr.Close() : Dr = Nothing
			r.Result = RESULTTYPE.SUCCESS
		Catch Ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			r.MessageException = Ex.Message
			r.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
		LastExecutionResult = r
		Return r
	End Function

	''' <summary>
	''' The SELECT runs before the DELETE in the same batch, so Rows ends up holding the rows as
	''' they were just before removal.
	''' </summary>
	Private FSecurity_MobileLoginD As String = "SELECT [Id], [UserId], [UserProfileId], [LoginDate], [Latitude], [Longitude] FROM [Security_MobileLogin] WHERE [Id] = @pId; DELETE FROM [Security_MobileLogin] WHERE [Id] = @pId;"
	'Delete by Primary Key
	Public Function DeleteByKey(ByVal pId As Integer) As ExecutionResult
		' Deletes the row with Id pId. IsHasResult tells whether such a row existed, while Result
		' is SUCCESS even when nothing matched.
		Dim r As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = FSecurity_MobileLoginD
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_MobileLoginD
		End If
		Try
			If SqlTransObj Is Nothing Then
				cmd.Parameters.Add("@pId", SqlDbType.Int)
				cmd.Parameters(0).Value = pId
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(0).Value = pId
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			r.IsHasResult = AssignResult(Dr)
			' Closing the reader consumes the rest of the batch, which includes the DELETE that
			' follows the SELECT.
			Dr.Close() : Dr = Nothing
			r.Result = RESULTTYPE.SUCCESS
		Catch Ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			r.MessageException = Ex.Message
			r.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
		LastExecutionResult = r
		Return r
	End Function

	Private FSecurity_MobileLoginDF As String = "SELECT [Id], [UserId], [UserProfileId], [LoginDate], [Latitude], [Longitude] FROM [Security_MobileLogin] WHERE {0}; DELETE FROM [Security_MobileLogin] WHERE {0};"
	'Delete with Filter
	Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
		' Filter fills both {0} slots, so the rows captured in Rows are the rows the DELETE then
		' removes. Filter "UserId = 'a'", for example, selects and deletes every login of that
		' user.
		Dim r As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = String.Format(FSecurity_MobileLoginDF, Filter)
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_MobileLoginDF, Filter)
		End If
		Try
			If SqlTransObj Is Nothing Then
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			r.IsHasResult = AssignResult(Dr)
			Dr.Close() : Dr = Nothing
			r.Result = RESULTTYPE.SUCCESS
		Catch Ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			r.MessageException = Ex.Message
			r.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
		LastExecutionResult = r
		Return r
	End Function

	Private FSecurity_MobileLoginT As String = "TRUNCATE TABLE [Security_MobileLogin];"
	'Truncate
	Public Function Truncate() As ExecutionResult
		' TRUNCATE returns no result set, so AssignResult finds no rows. Rows ends empty and
		' IsHasResult is False while Result is SUCCESS.
		Dim r As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = FSecurity_MobileLoginT
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_MobileLoginT
		End If
		Try
			If SqlTransObj Is Nothing Then
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			r.IsHasResult = AssignResult(Dr)
			Dr.Close() : Dr = Nothing
			r.Result = RESULTTYPE.SUCCESS
		Catch Ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			r.MessageException = Ex.Message
			r.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
		LastExecutionResult = r
		Return r
	End Function
	''' <summary>
	''' Here the UPDATE comes first and yields no result set. The reader's first result is therefore
	''' the SELECT, and Rows receives the row as stored after the update.
	''' </summary>
	Private FSecurity_MobileLoginU As String = "UPDATE [Security_MobileLogin] SET [UserId] = @pUserId, [UserProfileId] = @pUserProfileId, [LoginDate] = @pLoginDate, [Latitude] = @pLatitude, [Longitude] = @pLongitude WHERE [Id] = @pkId; SELECT [Id], [UserId], [UserProfileId], [LoginDate], [Latitude], [Longitude] FROM [Security_MobileLogin] WHERE [Id] = @pkId;"
	'Update by Primary Key
	Public Function BeginUpdate(ByVal pId As Integer) As ExecutionResult
		' Starts an edit by remembering pId for Update and reading the row into UpdateRow instead
		' of Rows. Result is SUCCESS when the row is found and EMPTY otherwise. The key is stored
		' before any query, so a later Update targets pId even when this lookup fails.
		pkId = pId
		Dim r As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = FSecurity_MobileLoginSK
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_MobileLoginSK
		End If
		Try
			If SqlTransObj Is Nothing Then
				cmd.Parameters.Add("@pId", SqlDbType.Int)
				cmd.Parameters(0).Value = pId
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(0).Value = pId
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			' Emptied so that after this call the loaded values live only in UpdateRow.
			Rows.Clear()
			' A fresh object each time keeps values from an earlier BeginUpdate out of this edit.
			UpdateRow = New Security_MobileLoginRow
			r.Result = RESULTTYPE.EMPTY
			While Dr.Read
				' Uses the same NULL mapping as AssignResult: a NULL Id becomes 0 and other NULL
				' columns become Nothing.
				If Dr.IsDBNull(0) Then
					UpdateRow.Id = 0
				Else
					UpdateRow.Id = Dr(0)
				End If
				UpdateRow.UserId = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
				UpdateRow.UserProfileId = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
				UpdateRow.LoginDate = DirectCast(IIf(Dr.IsDBNull(3), Nothing, Dr(3)), Nullable(Of Date))
				UpdateRow.Latitude = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
				UpdateRow.Longitude = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
				r.Result = RESULTTYPE.SUCCESS
			End While
			Dr.Close() : Dr = Nothing
		Catch Ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			r.MessageException = Ex.Message
			r.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
		LastExecutionResult = r
		Return r
	End Function

	Public Function Update() As ExecutionResult
		' pkId = Nothing compares against 0. Before any BeginUpdate, or after BeginUpdate(0), this
		' returns a new ExecutionResult without touching the database or LastExecutionResult.
		If pkId = Nothing Then Return New ExecutionResult
		Dim r As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = FSecurity_MobileLoginU
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_MobileLoginU
		End If
		Try
			If SqlTransObj Is Nothing Then
				' In connection-string mode this first reloads Rows with the stored row and
				' replaces LastExecutionResult, using its own connection. AssignResult below then
				' replaces Rows again with the updated row.
				GetDataByKey(pkId)
				cmd.Parameters.Add("@pkId", SqlDbType.Int)
				cmd.Parameters(0).Value = pkId
				cmd.Parameters.Add("@ppkId", SqlDbType.Int)
				cmd.Parameters(1).Value = UpdateRow.Id
				cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
				' All five data columns are written from UpdateRow. A field the caller left alone
				' keeps the value BeginUpdate loaded, and a field set to Nothing is written as
				' NULL.
				cmd.Parameters(2).Value = IIf(UpdateRow.UserId Is Nothing, DBNull.Value, UpdateRow.UserId)
				cmd.Parameters.Add("@pUserProfileId", SqlDbType.VarChar)
				cmd.Parameters(3).Value = IIf(UpdateRow.UserProfileId Is Nothing, DBNull.Value, UpdateRow.UserProfileId)
				cmd.Parameters.Add("@pLoginDate", SqlDbType.DateTime)
				cmd.Parameters(4).Value = IIf(UpdateRow.LoginDate Is Nothing, DBNull.Value, UpdateRow.LoginDate)
				cmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
				cmd.Parameters(5).Value = IIf(UpdateRow.Latitude Is Nothing, DBNull.Value, UpdateRow.Latitude)
				cmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
				cmd.Parameters(6).Value = IIf(UpdateRow.Longitude Is Nothing, DBNull.Value, UpdateRow.Longitude)
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pkId", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(0).Value = pkId
				SqlTransObj.SqlCmd.Parameters.Add("@ppkId", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.Id
				SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.UserId Is Nothing, DBNull.Value, UpdateRow.UserId)
				SqlTransObj.SqlCmd.Parameters.Add("@pUserProfileId", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.UserProfileId Is Nothing, DBNull.Value, UpdateRow.UserProfileId)
				SqlTransObj.SqlCmd.Parameters.Add("@pLoginDate", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.LoginDate Is Nothing, DBNull.Value, UpdateRow.LoginDate)
				SqlTransObj.SqlCmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.Latitude Is Nothing, DBNull.Value, UpdateRow.Latitude)
				SqlTransObj.SqlCmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.Longitude Is Nothing, DBNull.Value, UpdateRow.Longitude)
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			r.IsHasResult = AssignResult(Dr)
			Dr.Close() : Dr = Nothing
			' SUCCESS means the batch ran. IsHasResult is False when no row has Id pkId, because
			' then nothing was updated or selected.
			r.Result = RESULTTYPE.SUCCESS
		Catch Ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			r.MessageException = Ex.Message
			r.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
		LastExecutionResult = r
		Return r
	End Function

	''' <summary>
	''' The SELECT precedes the UPDATE, so Rows receives the matching rows with their values from
	''' before the change.
	''' </summary>
	Private FSecurity_MobileLoginUF As String = "SELECT [Id], [UserId], [UserProfileId], [LoginDate], [Latitude], [Longitude] FROM [Security_MobileLogin] WHERE {0}; UPDATE [Security_MobileLogin] SET {1} WHERE {0};"
	'Update with Filter
	Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
		' SetValues is inserted verbatim after SET, so it must be a complete assignment list such
		' as "Latitude = '0'". Filter restricts both statements, Rows captures the old values, and
		' IsHasResult tells whether anything matched.
		Dim r As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = String.Format(FSecurity_MobileLoginUF, Filter, SetValues)
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_MobileLoginUF, Filter, SetValues)
		End If
		Try
			If SqlTransObj Is Nothing Then
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			r.IsHasResult = AssignResult(Dr)
			Dr.Close() : Dr = Nothing
			r.Result = RESULTTYPE.SUCCESS
		Catch Ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			r.MessageException = Ex.Message
			r.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
		LastExecutionResult = r
		Return r
	End Function

	Public Function BulkInsert() As ExecutionResult
		' Sends every queued InsertRow to the table in one SqlBulkCopy. No column mappings are
		' set, so columns are matched by position. Each RowArray must therefore list its values in
		' the order of these six columns.
		Dim r As New ExecutionResult
		' Unlike the other methods, the connection is opened inside this Try, so a connection
		' failure also ends as FAILED.
		Try
			Dim dt As DataTable = New DataTable("Security_MobileLogin")
			dt.Columns.Add("Id")
			dt.Columns.Add("UserId")
			dt.Columns.Add("UserProfileId")
			dt.Columns.Add("LoginDate")
			dt.Columns.Add("Latitude")
			dt.Columns.Add("Longitude")
			For Each irow As Security_MobileLoginRow In InsertRow
				dt.Rows.Add(irow.RowArray)
			Next
			' Without a transaction, a dedicated connection is opened and disposed by Using. With
			' one, the copy runs on the SqlTrans connection and transaction, so it commits or
			' rolls back together with the other statements.
			If SqlTransObj Is Nothing Then
				Using SqlCon As New SqlClient.SqlConnection(ConnectionString)
					SqlCon.Open()
					Using bc As New SqlClient.SqlBulkCopy(SqlCon)
						bc.DestinationTableName = "Security_MobileLogin"
						bc.WriteToServer(dt)
					End Using
					dt.Dispose()
					r.Result = RESULTTYPE.SUCCESS
				End Using
			Else
				Using bc As New SqlClient.SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
					bc.DestinationTableName = "Security_MobileLogin"
					bc.WriteToServer(dt)
				End Using
				dt.Dispose()
				r.Result = RESULTTYPE.SUCCESS
			End If
			' Reached only when WriteToServer did not throw, so a failed copy leaves InsertRow
			' intact for another attempt.
			InsertRow.Clear()
		Catch Ex As Exception
			r.MessageException = Ex.Message
			r.Result = RESULTTYPE.FAILED
		End Try
		LastExecutionResult = r
		Return r
	End Function

	''' <summary>
	''' Returns True when a row with Id pId exists. It goes through GetDataByKey, so it also
	''' replaces Rows and LastExecutionResult. Query errors are caught there and reported through
	''' that result rather than thrown, while a connection that fails to open throws and is rethrown
	''' unchanged.
	''' </summary>
	Public Function IsKeyAvailable(ByVal pId As Integer) As Boolean
		Dim r As Boolean
		Try
			If GetDataByKey(pId).IsHasResult Then
				r = True
			Else
				r = False
			End If
		Catch Ex As Exception
			Throw
		End Try
		Return r
	End Function

	''' <summary>
	''' Shared by the query methods. It clears Rows, then turns each record of the reader's current
	''' result set into a row. Fields are read by position, so every SELECT feeding it must list Id,
	''' UserId, UserProfileId, LoginDate, Latitude and Longitude in that order. It returns True when
	''' at least one row was read; the caller still owns and closes the reader.
	''' </summary>
	Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
		Rows.Clear()
		While Dr.Read
			Dim r As Security_MobileLoginRow = New Security_MobileLoginRow
			If Dr.IsDBNull(0) Then
				r.Id = 0
			Else
				r.Id = Dr(0)
			End If
			r.UserId = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
			r.UserProfileId = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
			' IIf returns Object, so a DBNull yields Nothing and DirectCast turns it into an empty
			' Nullable(Of Date). A stored date is unboxed into the nullable.
			r.LoginDate = DirectCast(IIf(Dr.IsDBNull(3), Nothing, Dr(3)), Nullable(Of Date))
			r.Latitude = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
			r.Longitude = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
			Rows.Add(r)
		End While
		If Rows.Count > 0 Then
			Return True
		Else
			Return False
		End If
	End Function
End Class
