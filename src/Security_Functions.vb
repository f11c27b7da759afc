Imports System.Data.SqlClient

''' <summary>
''' Table gateway for the Security_Functions table. It works in one of two modes, fixed by the
''' constructor used: its own short-lived connection, or a shared SqlTrans holder whose command and
''' transaction are reused. Every query method loads result rows into Rows through AssignResult and
''' records its outcome in LastExecutionResult. Edits go through BeginUpdate, then changes to
''' UpdateRow, then Update. Bulk loads are queued in InsertRow.
''' </summary>
Public Class Security_Functions

    ''' <summary>
    ''' Used only when no SqlTrans was supplied; each call opens a fresh SqlConnection from it.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the own-connection path. With CloseConnection, closing the
    ''' reader also closes its connection, so the later explicit Close finds it already closed and
    ''' has no further effect.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of every data method, so it always reflects the most recent call,
    ''' including failures. The one exception is Update's early return, which leaves it unchanged.
    ''' </summary>
    Public LastExecutionResult As ExecutionResult = New ExecutionResult()
    ''' <summary>
    ''' Replaced wholesale by AssignResult on each query, so rows from an earlier call never survive
    ''' a new one.
    ''' </summary>
    Public Rows As List(Of Security_FunctionsRow) = New List(Of Security_FunctionsRow)()
    ''' <summary>
    ''' Filled by BeginUpdate with the row's current values, edited by the caller, then read field
    ''' by field by Update.
    ''' </summary>
    Public UpdateRow As Security_FunctionsRow = New Security_FunctionsRow()
    ''' <summary>
    ''' Rows queued for BulkInsert; the list is emptied only after a successful bulk write.
    ''' </summary>
    Public InsertRow As List(Of Security_FunctionsRow) = New List(Of Security_FunctionsRow)()

    ''' <summary>
    ''' Gives the first loaded row; it throws ArgumentOutOfRangeException when the last query
    ''' returned nothing, so check RowCount or the result first.
    ''' </summary>
    Public ReadOnly Property Row() As Security_FunctionsRow
        Get
            Return Rows(0)
        End Get
    End Property

    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Maps raw column names to display headers; rebuilt by PrepareNewColName before each use of
    ''' the DataTable property.
    ''' </summary>
    Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)()

    ''' <summary>
    ''' Builds a new table on every read from the current Rows, in the same eight-column order
    ''' AssignResult reads. CO and MO are typed DateTime and the rest String. Headers are then
    ''' renamed through Common.ReplaceColumnName using the mapping list.
    ''' </summary>
    Public ReadOnly Property Security_FunctionsDataTable() As DataTable
        Get
            Dim dt As New DataTable("Security_Functions")
            dt.Columns.Add("FunctionId", GetType(String))
            dt.Columns.Add("Description", GetType(String))
            dt.Columns.Add("ParentFunctionId", GetType(String))
            dt.Columns.Add("Active", GetType(String))
            dt.Columns.Add("CB", GetType(String))
            dt.Columns.Add("CO", GetType(DateTime))
            dt.Columns.Add("MB", GetType(String))
            dt.Columns.Add("MO", GetType(DateTime))
            For Each x As Security_FunctionsRow In Rows
                Dim r As Object() = New Object(7) {}
                r(0) = x.FunctionId
                r(1) = x.Description
                r(2) = x.ParentFunctionId
                r(3) = x.Active
                r(4) = x.CB
                r(5) = x.CO
                r(6) = x.MB
                r(7) = x.MO
                dt.Rows.Add(r)
            Next
            PrepareNewColName()
            Return Common.ReplaceColumnName(dt, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Clears the list first so repeated reads of the DataTable property do not pile up duplicate
    ''' mapping entries.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("FunctionId", "Function Id"))
        SubColNameList.Add(New SubsColName("Description", "Description"))
        SubColNameList.Add(New SubsColName("ParentFunctionId", "Parent Function Id"))
        SubColNameList.Add(New SubsColName("Active", "Active"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub

	''' <summary>
	''' Own-connection mode: SqlTransObj stays Nothing, so every method opens and closes its own
	''' connection.
	''' </summary>
	Public Sub New(ByVal pConnectionString As String)
		ConnectionString = pConnectionString
    End Sub

	''' <summary>
	''' When set, every method runs on this holder's SqlCmd, and BulkInsert uses its SqlCon and
	''' SqlTrn. This class never closes that connection, so all calls join whatever the holder has
	''' open.
	''' </summary>
	Private SqlTransObj As SqlTrans
	Public Sub New(ByRef pSqlTransaction As SqlTrans)
		SqlTransObj = pSqlTransaction
	End Sub

	''' <summary>
	''' Loads every row of the table into Rows; Result is EMPTY when the table has no rows and
	''' SUCCESS otherwise.
	''' </summary>
	Public Function GetData() As ExecutionResult
		Dim x As New ExecutionResult()
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing

		' The same branch pattern is used by every data method. One path builds and opens a
		' private command; the other reconfigures the shared command in place.
		If SqlTransObj Is Nothing Then

			cmd = New SqlCommand()
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = FSecurity_FunctionsSA
			' The connection is opened before the Try, so a failure to connect propagates to the
			' caller as an exception instead of coming back as a FAILED result.
			cmd.Connection.Open()
		Else

			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_FunctionsSA
		End If

		Try
			If SqlTransObj Is Nothing Then
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else

				' The shared command keeps parameters from whatever ran on it before, so they are
				' cleared even though this query takes none.
				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			' IsHasResult is True when at least one row was read; Rows now holds exactly the
			' returned rows.
			x.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			If Rows.Count = 0 Then
				x.Result = RESULTTYPE.EMPTY
			Else
				x.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			' The reader is closed on failure so the connection is not left holding an open
			' reader.
			If Dr IsNot Nothing Then Dr.Close()
			x.MessageException = ex.Message
			x.Result = RESULTTYPE.FAILED
		End Try
		' Only the private command is closed and disposed; the shared transaction command must
		' stay usable for later calls.
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = x

		Return x
	End Function

	''' <summary>
	''' Looks up one row by FunctionId through a parameterised query. EMPTY means no row carries
	''' that key.
	''' </summary>
	Public Function GetDataByKey(ByVal pFunctionId As String) As ExecutionResult
		Dim x As New ExecutionResult()
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then

			cmd = New SqlCommand()
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = FSecurity_FunctionsSK
			cmd.Connection.Open()
		Else

			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_FunctionsSK
		End If

		Try
			If SqlTransObj Is Nothing Then
				' The key travels as a VarChar parameter, not as text spliced into the SQL.
				cmd.Parameters.Add("@pFunctionId", SqlDbType.VarChar).Value = pFunctionId
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else

				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pFunctionId", SqlDbType.VarChar).Value = pFunctionId
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			x.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			If Rows.Count = 0 Then
				x.Result = RESULTTYPE.EMPTY
			Else
				x.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			x.MessageException = ex.Message
			x.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = x

		Return x
	End Function

	''' <summary>
	''' Filter is inserted verbatim after WHERE, so it must be a complete SQL predicate with its own
	''' quoting. For example, "[Active] = 'Y'" yields "... FROM [Security_Functions] WHERE [Active]
	''' = 'Y';".
	''' </summary>
	Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
		Dim x As New ExecutionResult()
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then

			cmd = New SqlCommand()
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = String.Format(FSecurity_FunctionsSAF, Filter)
			cmd.Connection.Open()
		Else

			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_FunctionsSAF, Filter)
		End If

		Try
			If SqlTransObj Is Nothing Then
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else

				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			x.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			If Rows.Count = 0 Then
				x.Result = RESULTTYPE.EMPTY
			Else
				x.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			x.MessageException = ex.Message
			x.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = x

		Return x
	End Function

	''' <summary>
	''' Like GetDataFilter, with the row limit placed at {1} of the template and the filter at {0}.
	''' </summary>
	Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
		Dim x As New ExecutionResult()
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then

			cmd = New SqlCommand()
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			' Example: Filter "[ParentFunctionId] IS NULL" with NumberOfRows 5 produces "SELECT
			' TOP 5 ... WHERE [ParentFunctionId] IS NULL;".
			cmd.CommandText = String.Format(FSecurity_FunctionsSAFTOPN, Filter, NumberOfRows)
			cmd.Connection.Open()
		Else

			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_FunctionsSAFTOPN, Filter, NumberOfRows)
		End If

		Try
			If SqlTransObj Is Nothing Then
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else

				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			x.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			If Rows.Count = 0 Then
				x.Result = RESULTTYPE.EMPTY
			Else
				x.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			x.MessageException = ex.Message
			x.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = x

		Return x
	End Function

	''' <summary>
	''' Inserts one row, then selects it back by FunctionId in the same batch. On success, Rows
	''' holds the stored row as the database now has it.
	''' </summary>
	Public Function Insert(ByVal pFunctionId As Object, ByVal pDescription As Object, ByVal pParentFunctionId As Object, ByVal pActive As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
		Dim x As New ExecutionResult()
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then

			cmd = New SqlCommand()
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = FSecurity_FunctionsI
			cmd.Connection.Open()
		Else

			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_FunctionsI
		End If

		Try
			If SqlTransObj Is Nothing Then
				' A parameter whose Value is Nothing is not sent as NULL by SqlClient, so Nothing
				' is swapped for DBNull.Value. IIf evaluates both branches, which is harmless here
				' because both are plain values.
				cmd.Parameters.Add("@pFunctionId", SqlDbType.VarChar).Value = IIf(pFunctionId Is Nothing, DBNull.Value, pFunctionId)
				cmd.Parameters.Add("@pDescription", SqlDbType.VarChar).Value = IIf(pDescription Is Nothing, DBNull.Value, pDescription)
				cmd.Parameters.Add("@pParentFunctionId", SqlDbType.VarChar).Value = IIf(pParentFunctionId Is Nothing, DBNull.Value, pParentFunctionId)
				cmd.Parameters.Add("@pActive", SqlDbType.VarChar).Value = IIf(pActive Is Nothing, DBNull.Value, pActive)
				cmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
				' CO and MO are sent as DateTime, so values passed for them must convert to a
				' date.
				cmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
				cmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
				cmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else

				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pFunctionId", SqlDbType.VarChar).Value = IIf(pFunctionId Is Nothing, DBNull.Value, pFunctionId)
				SqlTransObj.SqlCmd.Parameters.Add("@pDescription", SqlDbType.VarChar).Value = IIf(pDescription Is Nothing, DBNull.Value, pDescription)
				SqlTransObj.SqlCmd.Parameters.Add("@pParentFunctionId", SqlDbType.VarChar).Value = IIf(pParentFunctionId Is Nothing, DBNull.Value, pParentFunctionId)
				SqlTransObj.SqlCmd.Parameters.Add("@pActive", SqlDbType.VarChar).Value = IIf(pActive Is Nothing, DBNull.Value, pActive)
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
				SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
				SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			x.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			' Reported as SUCCESS whenever no exception occurs; there is no EMPTY outcome for
			' inserts.
			x.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			x.MessageException = ex.Message
			x.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = x

		Return x
	End Function

	''' <summary>
	''' The command selects the row before deleting it. Rows therefore holds the deleted row, and
	''' IsHasResult tells whether the key matched anything.
	''' </summary>
	Public Function DeleteByKey(ByVal pFunctionId As String) As ExecutionResult
		Dim x As New ExecutionResult()
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then

			cmd = New SqlCommand()
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = FSecurity_FunctionsD
			cmd.Connection.Open()
		Else

			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_FunctionsD
		End If

		Try
			If SqlTransObj Is Nothing Then
				cmd.Parameters.Add("@pFunctionId", SqlDbType.VarChar).Value = pFunctionId
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else

				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pFunctionId", SqlDbType.VarChar).Value = pFunctionId
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			' AssignResult reads only the first result set, which is the SELECT issued before the
			' DELETE.
			x.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			x.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			x.MessageException = ex.Message
			x.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = x

		Return x
	End Function

	''' <summary>
	''' The filter is substituted at both {0} places, in the SELECT and in the DELETE. Rows then
	''' lists exactly the rows that the same predicate removes.
	''' </summary>
	Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
		Dim x As New ExecutionResult()
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then

			cmd = New SqlCommand()
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = String.Format(FSecurity_FunctionsDF, Filter)
			cmd.Connection.Open()
		Else

			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_FunctionsDF, Filter)
		End If

		Try
			If SqlTransObj Is Nothing Then
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else

				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			x.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			x.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			x.MessageException = ex.Message
			x.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = x

		Return x
	End Function

	''' <summary>
	''' Empties the whole table. The command returns no result set, so Rows ends up empty and
	''' IsHasResult is False even when the call succeeds.
	''' </summary>
	Public Function Truncate() As ExecutionResult
		Dim x As New ExecutionResult()
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then

			cmd = New SqlCommand()
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = FSecurity_FunctionsT
			cmd.Connection.Open()
		Else

			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_FunctionsT
		End If

		Try
			If SqlTransObj Is Nothing Then
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else

				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			x.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			x.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			x.MessageException = ex.Message
			x.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = x

		Return x
	End Function

	''' <summary>
	''' Key of the row being edited, remembered between BeginUpdate and Update; Update does nothing
	''' while it is empty.
	''' </summary>
	Private pkFunctionId As String = Nothing
	''' <summary>
	''' Starts an edit. It remembers the key, clears Rows and copies the matching row's current
	''' values into UpdateRow. Result is EMPTY if the key was not found, and IsHasResult is not set
	''' here.
	''' </summary>
	Public Function BeginUpdate(ByVal pFunctionId As String) As ExecutionResult
		pkFunctionId = pFunctionId
		Dim x As New ExecutionResult()
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then

			cmd = New SqlCommand()
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = FSecurity_FunctionsSK
			cmd.Connection.Open()
		Else

			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_FunctionsSK
		End If

		Try
			If SqlTransObj Is Nothing Then
				cmd.Parameters.Add("@pFunctionId", SqlDbType.VarChar).Value = pFunctionId
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else

				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pFunctionId", SqlDbType.VarChar).Value = pFunctionId
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If

			' Rows is cleared but not refilled, so after BeginUpdate the row is available only
			' through UpdateRow.
			Rows.Clear()
			' A fresh UpdateRow means that when no row matches, no values from an earlier edit
			' remain.
			UpdateRow = New Security_FunctionsRow()
			x.Result = RESULTTYPE.EMPTY
			' Result stays EMPTY unless at least one row is read; each row read overwrites all
			' eight fields.
			While Dr.Read()
				UpdateRow.FunctionId = Dr(0)
				' Nullable columns (1, 2, 6, 7) map DBNull to Nothing. Update later maps Nothing
				' back to DBNull, so NULLs survive the round trip.
				UpdateRow.Description = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
				UpdateRow.ParentFunctionId = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
				UpdateRow.Active = Dr(3)
				UpdateRow.CB = Dr(4)
				UpdateRow.CO = Dr(5)
				UpdateRow.MB = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
				UpdateRow.MO = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
				x.Result = RESULTTYPE.SUCCESS

			End While
			Dr.Close()
			Dr = Nothing
		Catch ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			x.MessageException = ex.Message
			x.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = x

		Return x
	End Function

	''' <summary>
	''' Writes UpdateRow back to the row whose key was given to BeginUpdate. The statement also sets
	''' FunctionId itself, so changing UpdateRow.FunctionId renames the key.
	''' </summary>
	Public Function Update() As ExecutionResult
		' With a String operand, = Nothing is also True for an empty string. Either case returns a
		' blank result without touching the database or LastExecutionResult.
		If pkFunctionId = Nothing Then
			Return (New ExecutionResult())
		End If
		Dim x As New ExecutionResult()
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then

			cmd = New SqlCommand()
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = FSecurity_FunctionsU
			cmd.Connection.Open()
		Else

			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FSecurity_FunctionsU
		End If

		Try
			If SqlTransObj Is Nothing Then
				GetDataByKey(pkFunctionId)
				' @pkFunctionId is the old key used in WHERE; @ppkFunctionId is the new key
				' written to the row and used by the trailing SELECT.
				cmd.Parameters.Add("@pkFunctionId", SqlDbType.VarChar).Value = pkFunctionId
				cmd.Parameters.Add("@ppkFunctionId", SqlDbType.VarChar).Value = UpdateRow.FunctionId
				cmd.Parameters.Add("@pDescription", SqlDbType.VarChar).Value = IIf(UpdateRow.Description Is Nothing, DBNull.Value, UpdateRow.Description)
				cmd.Parameters.Add("@pParentFunctionId", SqlDbType.VarChar).Value = IIf(UpdateRow.ParentFunctionId Is Nothing, DBNull.Value, UpdateRow.ParentFunctionId)
				' Active, CB and CO are passed as stored, with no Nothing-to-DBNull mapping,
				' unlike the nullable fields around them.
				cmd.Parameters.Add("@pActive", SqlDbType.VarChar).Value = UpdateRow.Active
				cmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = UpdateRow.CB
				cmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = UpdateRow.CO
				cmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				cmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else

				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pkFunctionId", SqlDbType.VarChar).Value = pkFunctionId
				SqlTransObj.SqlCmd.Parameters.Add("@ppkFunctionId", SqlDbType.VarChar).Value = UpdateRow.FunctionId
				SqlTransObj.SqlCmd.Parameters.Add("@pDescription", SqlDbType.VarChar).Value = IIf(UpdateRow.Description Is Nothing, DBNull.Value, UpdateRow.Description)
				SqlTransObj.SqlCmd.Parameters.Add("@pParentFunctionId", SqlDbType.VarChar).Value = IIf(UpdateRow.ParentFunctionId Is Nothing, DBNull.Value, UpdateRow.ParentFunctionId)
				SqlTransObj.SqlCmd.Parameters.Add("@pActive", SqlDbType.VarChar).Value = UpdateRow.Active
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = UpdateRow.CB
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = UpdateRow.CO
				SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			' Rows receives the row as it reads after the update, found under its new key.
			x.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			' Tracks a rename so a second Update finds the row. Example: BeginUpdate("A"), set
			' UpdateRow.FunctionId = "B", Update runs WHERE FunctionId = 'A', and pkFunctionId
			' becomes "B".
			pkFunctionId = UpdateRow.FunctionId
			x.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			x.MessageException = ex.Message
			x.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = x

		Return x
	End Function

	''' <summary>
	''' Filter goes to {0} and SetValues to {1} as raw SQL. For example, SetValues "[Active] = 'N'"
	''' with Filter "[CB] = 'x'" builds "SELECT ... WHERE [CB] = 'x'; UPDATE ... SET [Active] = 'N'
	''' WHERE [CB] = 'x';".
	''' </summary>
	Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
		Dim x As New ExecutionResult()
		Dim cmd As SqlCommand = Nothing
		Dim Dr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then

			cmd = New SqlCommand()
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = Common.CommandTimeout
			cmd.CommandText = String.Format(FSecurity_FunctionsUF, Filter, SetValues)
			cmd.Connection.Open()
		Else

			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_FunctionsUF, Filter, SetValues)
		End If

		Try
			If SqlTransObj Is Nothing Then
				Dr = cmd.ExecuteReader(CommandBehaviour)
			Else

				SqlTransObj.SqlCmd.Parameters.Clear()
				Dr = SqlTransObj.SqlCmd.ExecuteReader()
			End If
			' The SELECT runs before the UPDATE, so Rows holds the matching rows with their values
			' before the change.
			x.IsHasResult = AssignResult(Dr)
			Dr.Close()
			Dr = Nothing
			x.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If Dr IsNot Nothing Then Dr.Close()
			x.MessageException = ex.Message
			x.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = x

		Return x
	End Function

	''' <summary>
	''' Streams every queued InsertRow entry to the table with SqlBulkCopy. On success the queue is
	''' emptied; on failure it stays intact, so the same rows can be sent again.
	''' </summary>
	Public Function BulkInsert() As ExecutionResult
		Dim ExResult As New ExecutionResult()
		Try
			' Without column mappings, SqlBulkCopy matches columns by position, so each RowArray
			' must list its values in the table's column order. The names here only label the
			' columns.
			Dim Dt As DataTable = New DataTable("Security_Functions")
			Dt.Columns.Add("FunctionId")
			Dt.Columns.Add("Description")
			Dt.Columns.Add("ParentFunctionId")
			Dt.Columns.Add("Active")
			Dt.Columns.Add("CB")
			Dt.Columns.Add("CO")
			Dt.Columns.Add("MB")
			Dt.Columns.Add("MO")
			For Each x As Security_FunctionsRow In InsertRow
				Dt.Rows.Add(x.RowArray)
			Next

			If SqlTransObj Is Nothing Then
				' Own-connection path: the Using blocks close the connection and the bulk copier
				' even when WriteToServer throws.
				Using sqlCon As SqlConnection = New SqlConnection(ConnectionString)
					sqlCon.Open()
					Using objbulk As SqlBulkCopy = New SqlBulkCopy(sqlCon)
						objbulk.DestinationTableName = "Security_Functions"
						objbulk.WriteToServer(Dt)
					End Using
					Dt.Dispose()
					ExResult.Result = RESULTTYPE.SUCCESS
				End Using
			Else
				' On the transaction path, the rows are written inside the holder's open
				' transaction on its connection.
				Using objbulk As SqlBulkCopy = New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
					objbulk.DestinationTableName = "Security_Functions"
					objbulk.WriteToServer(Dt)
				End Using
				Dt.Dispose()
				ExResult.Result = RESULTTYPE.SUCCESS
			End If
			InsertRow.Clear()
		Catch ex As Exception
			ExResult.MessageException = ex.Message
			ExResult.Result = RESULTTYPE.FAILED
		End Try
		LastExecutionResult = ExResult

		Return ExResult
	End Function

	''' <summary>
	''' Returns True when a row with this FunctionId already exists. As a side effect it replaces
	''' Rows and LastExecutionResult through GetDataByKey.
	''' </summary>
	Public Function IsKeyAvailable(ByVal pFunctionId As String) As Boolean
		Try
			Dim ExResult As ExecutionResult = GetDataByKey(pFunctionId)
			If ExResult.IsHasResult Then
				Return True
			End If
			Return False
		Catch ex As Exception
			' GetDataByKey turns query errors into a FAILED result, so only errors raised outside
			' its Try, such as a failed connection open, reach this rethrow.
			Throw
		End Try
	End Function

	''' <summary>
	''' Reads every row of the reader's current result set into a cleared Rows list and reports
	''' whether any row arrived. All callers depend on the column order of the SELECT templates
	''' below.
	''' </summary>
	Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
		Rows.Clear()
		While Dr.Read()
			Dim Row As New Security_FunctionsRow()
			' Columns are read by position 0 to 7, so every SELECT that feeds this method must
			' list the columns in exactly this order.
			Row.FunctionId = Dr(0)
			' Only Description, ParentFunctionId, MB and MO are checked for DBNull; the other four
			' are assigned as read.
			Row.Description = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
			Row.ParentFunctionId = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
			Row.Active = Dr(3)
			Row.CB = Dr(4)
			Row.CO = Dr(5)
			Row.MB = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
			Row.MO = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
			Rows.Add(Row)
        End While
        If Rows.Count > 0 Then
            AssignResult = True
        Else
            AssignResult = False
        End If
    End Function

	''' <summary>
	''' Unfiltered select. It is the source of the eight-column order that AssignResult and the
	''' DataTable property rely on.
	''' </summary>
	Private FSecurity_FunctionsSA As String = "SELECT [FunctionId], [Description], [ParentFunctionId], [Active], [CB], [CO], [MB], [MO] FROM [Security_Functions];"
	''' <summary>
	''' The {0} placeholder takes a caller-supplied predicate through String.Format.
	''' </summary>
	Private FSecurity_FunctionsSAF As String = "SELECT [FunctionId], [Description], [ParentFunctionId], [Active], [CB], [CO], [MB], [MO] FROM [Security_Functions] WHERE {0};"
	''' <summary>
	''' {1} is the TOP row count and {0} the predicate, filled positionally by GetDataFilterTopN.
	''' </summary>
	Private FSecurity_FunctionsSAFTOPN As String = "SELECT TOP {1} [FunctionId], [Description], [ParentFunctionId], [Active], [CB], [CO], [MB], [MO] FROM [Security_Functions] WHERE {0};"
	''' <summary>
	''' Key lookup shared by GetDataByKey and BeginUpdate.
	''' </summary>
	Private FSecurity_FunctionsSK As String = "SELECT [FunctionId], [Description], [ParentFunctionId], [Active], [CB], [CO], [MB], [MO] FROM [Security_Functions] WHERE [FunctionId] = @pFunctionId;"
	''' <summary>
	''' The insert is followed by a select of the new row, so the caller sees what was stored.
	''' </summary>
	Private FSecurity_FunctionsI As String = "INSERT INTO [Security_Functions] ([FunctionId], [Description], [ParentFunctionId], [Active], [CB], [CO], [MB], [MO]) VALUES (@pFunctionId, @pDescription, @pParentFunctionId, @pActive, @pCB, @pCO, @pMB, @pMO); SELECT [FunctionId], [Description], [ParentFunctionId], [Active], [CB], [CO], [MB], [MO] FROM [Security_Functions] WHERE [FunctionId] = @pFunctionId;"
	''' <summary>
	''' The select runs before the delete so the removed row can be returned.
	''' </summary>
	Private FSecurity_FunctionsD As String = "SELECT [FunctionId], [Description], [ParentFunctionId], [Active], [CB], [CO], [MB], [MO] FROM [Security_Functions] WHERE [FunctionId] = @pFunctionId; DELETE FROM [Security_Functions] WHERE [FunctionId] = @pFunctionId;"
	''' <summary>
	''' The same predicate fills both {0} places, so the rows listed are the rows deleted.
	''' </summary>
	Private FSecurity_FunctionsDF As String = "SELECT [FunctionId], [Description], [ParentFunctionId], [Active], [CB], [CO], [MB], [MO] FROM [Security_Functions] WHERE {0}; DELETE FROM [Security_Functions] WHERE {0};"
	''' <summary>
	''' Produces no rows, so AssignResult leaves Rows empty after a truncate.
	''' </summary>
	Private FSecurity_FunctionsT As String = "TRUNCATE TABLE [Security_Functions];"
	''' <summary>
	''' WHERE uses the old key and the trailing SELECT the new one, so a renamed row is still
	''' returned.
	''' </summary>
	Private FSecurity_FunctionsU As String = "UPDATE [Security_Functions] SET [FunctionId] = @ppkFunctionId, [Description] = @pDescription, [ParentFunctionId] = @pParentFunctionId, [Active] = @pActive, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [FunctionId] = @pkFunctionId; SELECT [FunctionId], [Description], [ParentFunctionId], [Active], [CB], [CO], [MB], [MO] FROM [Security_Functions] WHERE [FunctionId] = @ppkFunctionId;"
	''' <summary>
	''' Selects the matching rows first, then applies SetValues to the same predicate.
	''' </summary>
	Private FSecurity_FunctionsUF As String = "SELECT [FunctionId], [Description], [ParentFunctionId], [Active], [CB], [CO], [MB], [MO] FROM [Security_Functions] WHERE {0}; UPDATE [Security_Functions] SET {1} WHERE {0};"

End Class
