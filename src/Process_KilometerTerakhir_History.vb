Imports System.Data
Imports System.Data.SqlClient

Imports System.Collections.Generic


Public Class Process_KilometerTerakhir_History

    ''' <summary>
    ''' Only used when no SqlTrans object was passed in; each method then opens its own
    ''' SqlConnection from this string and closes it before returning.
    ''' </summary>
    Public ConnectionString As String = "" 
	
	''' <summary>
	''' With CloseConnection, closing the reader also closes its connection. Only the own-connection
	''' path passes this flag; the transaction path calls ExecuteReader without it, so the shared
	''' connection stays open for later statements.
	''' </summary>
	Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection

    ''' <summary>
    ''' Every data method stores its ExecutionResult here just before returning, so callers can
    ''' check the last outcome without keeping the return value.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
	
''' <summary>
''' Filled by AssignResult, which clears it first, so it only ever holds rows from the most recent
''' read. BeginUpdate also clears it.
''' </summary>
Public Rows As New List(Of Process_KilometerTerakhir_HistoryRow)
    ''' <summary>
    ''' BeginUpdate loads this row and Update reads its fields as parameter values; the caller edits
    ''' the fields between those two calls.
    ''' </summary>
    Public UpdateRow As New Process_KilometerTerakhir_HistoryRow
    ''' <summary>
    ''' Gives the first element of Rows; when Rows is empty, indexing element 0 of the List throws
    ''' ArgumentOutOfRangeException instead of returning Nothing.
    ''' </summary>
    Public ReadOnly Property Row() As Process_KilometerTerakhir_HistoryRow
        get
            return Rows(0)
        End Get
    End Property

    ''' <summary>
    ''' Queue of rows for BulkInsert, which clears it only after a successful write.
    ''' </summary>
    Public InsertRow As New List(Of Process_KilometerTerakhir_HistoryRow)

    Public ReadOnly Property RowCount() as Integer
        get
            return Rows.Count
        End Get
    End Property
	
	''' <summary>
	''' Builds a new DataTable from the current Rows on every read, so later edits to Rows are not
	''' reflected in a table already returned. Columns are typed here and then renamed through
	''' ReplaceColumnName using SubColNameList.
	''' </summary>
	Public ReadOnly Property Process_KilometerTerakhir_HistoryDataTable() As System.Data.DataTable
        Get
            Dim dtResult As New DataTable("Process_KilometerTerakhir_History")
            dtResult.Columns.Add("Id", GetType(Integer))
            dtResult.Columns.Add("KodeDriver", GetType(String))
            dtResult.Columns.Add("KodeBus", GetType(String))
            dtResult.Columns.Add("KilometerInput", GetType(Integer))
            dtResult.Columns.Add("KilometerTerakhir", GetType(Integer))
            dtResult.Columns.Add("CB", GetType(String))
            dtResult.Columns.Add("CO", GetType(Date))
            Dim Row as Process_KilometerTerakhir_HistoryRow
            For Each Row In Rows
                ' Dim o(6) declares seven elements, indices 0 to 6, one per column added above and
                ' in the same order.
                Dim o(6) As Object
                o(0) = Row.Id
                o(1) = Row.KodeDriver
                o(2) = Row.KodeBus
                o(3) = Row.KilometerInput
                o(4) = Row.KilometerTerakhir
                o(5) = Row.CB
                o(6) = Row.CO
                dtResult.Rows.Add(o)
            Next
            ' The caption list is rebuilt just before renaming, so the mapping is always the seven
            ' pairs below no matter how often the property is read.
            PrepareNewColName()
            Return ReplaceColumnName(dtResult, SubColNameList)
        End Get
    End Property
	
    ''' <summary>
    ''' Pairs of source column name and display caption, consumed by ReplaceColumnName in the
    ''' DataTable property.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
	
    ''' <summary>
    ''' Clearing first keeps exactly seven entries after any number of calls instead of accumulating
    ''' duplicates.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("Id","Id"))
        SubColNameList.Add(New SubsColName("KodeDriver","Kode Driver"))
        SubColNameList.Add(New SubsColName("KodeBus","Kode Bus"))
        SubColNameList.Add(New SubsColName("KilometerInput","Kilometer Input"))
        SubColNameList.Add(New SubsColName("KilometerTerakhir","Kilometer Terakhir"))
        SubColNameList.Add(New SubsColName("CB","C B"))
        SubColNameList.Add(New SubsColName("CO","C O"))
    End Sub
	
    ''' <summary>
    ''' Standalone mode: SqlTransObj stays Nothing, so every method takes the branch that creates,
    ''' opens and disposes its own command and connection.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub
	
	Private SqlTransObj As SqlTrans
	
    ''' <summary>
    ''' Transaction mode: methods reuse SqlTransObj.SqlCmd, clear its parameters on each call and
    ''' never open or close its connection, so commit, rollback and closing belong to the SqlTrans
    ''' owner.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
	End Sub
	
        ''' <summary>
        ''' Key recorded by BeginUpdate; Update does nothing while it is still 0.
        ''' </summary>
        Private pkId As Integer = 0
	
	Private FProcess_KilometerTerakhir_HistorySA As String =            "SELECT [Id], [KodeDriver], [KodeBus], [KilometerInput], [KilometerTerakhir], [CB], [CO] FROM [Process_KilometerTerakhir_History];" 
    Private FProcess_KilometerTerakhir_HistorySAF As String =           "SELECT [Id], [KodeDriver], [KodeBus], [KilometerInput], [KilometerTerakhir], [CB], [CO] FROM [Process_KilometerTerakhir_History] WHERE {0};" 
    ''' <summary>
    ''' {0} takes the filter and {1} the row count; for example filter "KodeBus = 'B1'" with 5
    ''' produces "SELECT TOP 5 ... WHERE KodeBus = 'B1';".
    ''' </summary>
    Private FProcess_KilometerTerakhir_HistorySAFTOPN As String =       "SELECT TOP {1} [Id], [KodeDriver], [KodeBus], [KilometerInput], [KilometerTerakhir], [CB], [CO] FROM [Process_KilometerTerakhir_History] WHERE {0};" 
    Private FProcess_KilometerTerakhir_HistorySK As String =            "SELECT [Id], [KodeDriver], [KodeBus], [KilometerInput], [KilometerTerakhir], [CB], [CO] FROM [Process_KilometerTerakhir_History] WHERE [Id] = @pId;" 
    ''' <summary>
    ''' After the INSERT, the same batch selects the new row by SCOPE_IDENTITY(), so the reader
    ''' returns the stored row with its generated Id, and AssignResult puts that row into Rows.
    ''' </summary>
    Private FProcess_KilometerTerakhir_HistoryI As String =             "INSERT INTO [Process_KilometerTerakhir_History] ([KodeDriver], [KodeBus], [KilometerInput], [KilometerTerakhir], [CB], [CO]) VALUES (@pKodeDriver, @pKodeBus, @pKilometerInput, @pKilometerTerakhir, @pCB, @pCO); SELECT [Id], [KodeDriver], [KodeBus], [KilometerInput], [KilometerTerakhir], [CB], [CO] FROM [Process_KilometerTerakhir_History] WHERE [Id] = SCOPE_IDENTITY();" 
    ''' <summary>
    ''' The SELECT runs before the DELETE in the same batch, so the reader returns the rows about to
    ''' be removed and Rows ends up holding a copy of what was deleted.
    ''' </summary>
    Private FProcess_KilometerTerakhir_HistoryD As String =             "SELECT [Id], [KodeDriver], [KodeBus], [KilometerInput], [KilometerTerakhir], [CB], [CO] FROM [Process_KilometerTerakhir_History] WHERE [Id] = @pId; DELETE FROM [Process_KilometerTerakhir_History] WHERE [Id] = @pId;" 
    Private FProcess_KilometerTerakhir_HistoryDF As String =            "SELECT [Id], [KodeDriver], [KodeBus], [KilometerInput], [KilometerTerakhir], [CB], [CO] FROM [Process_KilometerTerakhir_History] WHERE {0}; DELETE FROM [Process_KilometerTerakhir_History] WHERE {0};" 
    ''' <summary>
    ''' TRUNCATE returns no result set, so AssignResult leaves Rows empty and IsHasResult is False.
    ''' </summary>
    Private FProcess_KilometerTerakhir_HistoryT As String =             "TRUNCATE TABLE [Process_KilometerTerakhir_History];" 
    Private FProcess_KilometerTerakhir_HistoryU As String =             "UPDATE [Process_KilometerTerakhir_History] SET [KodeDriver] = @pKodeDriver, [KodeBus] = @pKodeBus, [KilometerInput] = @pKilometerInput, [KilometerTerakhir] = @pKilometerTerakhir, [CB] = @pCB, [CO] = @pCO WHERE [Id] = @pkId; SELECT [Id], [KodeDriver], [KodeBus], [KilometerInput], [KilometerTerakhir], [CB], [CO] FROM [Process_KilometerTerakhir_History] WHERE [Id] = @pkId;" 
    ''' <summary>
    ''' {0} is the raw WHERE text and {1} the raw SET list. Because the SELECT comes first, Rows
    ''' receives the values from before the update.
    ''' </summary>
    Private FProcess_KilometerTerakhir_HistoryUF As String =            "SELECT [Id], [KodeDriver], [KodeBus], [KilometerInput], [KilometerTerakhir], [CB], [CO] FROM [Process_KilometerTerakhir_History] WHERE {0}; UPDATE [Process_KilometerTerakhir_History] SET {1} WHERE {0};" 

    ''' <summary>
    ''' Reads the whole table into Rows. The status is EMPTY when no row came back and SUCCESS
    ''' otherwise.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        ' Same two-way setup as in every method: either a fresh command on its own connection, or
        ' the shared transaction command with its text and timeout overwritten.
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand() With {.Connection = New SqlConnection(ConnectionString), .CommandType = CommandType.Text, .CommandTimeout = CommandTimeout}
            Cmd.CommandText = FProcess_KilometerTerakhir_HistorySA
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KilometerTerakhir_HistorySA
        End If

        Try
            If SqlTransObj Is Nothing Then
				' CommandBehaviour closes the connection when the reader closes; the explicit
				' Close afterwards has no effect on a connection that is already closed.
				Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
				' The shared command may still carry parameters from a previous call, so they are
				' cleared even though this statement needs none.
				SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' AssignResult replaces the contents of Rows and returns True when at least one row
            ' was read.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            If Rows.count = 0 Then Result.Result = RESULTTYPE.EMPTY Else Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            ' Exceptions are not rethrown, so the caller has to check Result.Result. Rows keeps
            ' whatever AssignResult had added before the failure.
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.Failed
            If Dr IsNot Nothing Then Dr.Close()
        End Try
        ' Only a command this method created is closed and disposed; in transaction mode the
        ' connection belongs to SqlTransObj.
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LAstExecutionResult = Result
        Return Result
    End Function
	
    ''' <summary>
    ''' Loads the rows whose Id equals pId into Rows through a bound parameter. The status is EMPTY
    ''' when nothing matches.
    ''' </summary>
    Public Function GetDataByKey(ByVal pId As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand() With {.Connection = New SqlConnection(ConnectionString), .CommandType = CommandType.Text, .CommandTimeout = CommandTimeout}
            Cmd.CommandText = FProcess_KilometerTerakhir_HistorySK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KilometerTerakhir_HistorySK
        End If

        Try
            If SqlTransObj Is Nothing Then
	            ' The command is new here, so the parameter just added is at index 0.
	            Cmd.Parameters.Add("@pId", SqlDbType.Int)
				Cmd.Parameters(0).Value = pId
				Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
				SqlTransObj.SqlCmd.Parameters.Clear()
	            SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(0).Value = pId
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            If Rows.count = 0 Then Result.Result = RESULTTYPE.EMPTY Else Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.Failed
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LAstExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Filter is inserted as the WHERE body, for example "KodeDriver = 'D01'". An empty string
    ''' gives "WHERE ;", which the server rejects, so the call reports Failed.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand() With {.Connection = New SqlConnection(ConnectionString), .CommandType = CommandType.Text, .CommandTimeout = CommandTimeout}
            Cmd.CommandText = String.Format(FProcess_KilometerTerakhir_HistorySAF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_KilometerTerakhir_HistorySAF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
				Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
				' Clears parameters left on the shared command by earlier calls before running a
				' statement that uses none.
				SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            If Rows.count = 0 Then Result.Result = RESULTTYPE.EMPTY Else Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.Failed
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LAstExecutionResult = Result
        Return Result
    End Function	

    ''' <summary>
    ''' Like GetDataFilter but limited to NumberOfRows rows. Without an ORDER BY, which rows TOP
    ''' returns is up to the server.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand() With {.Connection = New SqlConnection(ConnectionString), .CommandType = CommandType.Text, .CommandTimeout = CommandTimeout}
            ' String.Format fills {0} with Filter and {1} with NumberOfRows, converted with the
            ' current culture's format.
            Cmd.CommandText = String.Format(FProcess_KilometerTerakhir_HistorySAFTOPN, Filter, NumberOfRows)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_KilometerTerakhir_HistorySAFTOPN, Filter, NumberOfRows)
        End If

        Try
            If SqlTransObj Is Nothing Then
				Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
				SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            If Rows.count = 0 Then Result.Result = RESULTTYPE.EMPTY Else Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.Failed
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LAstExecutionResult = Result
        Return Result

    End Function


    ''' <summary>
    ''' Parameters are typed Object so a caller can pass Nothing for any column; Nothing is sent as
    ''' SQL NULL.
    ''' </summary>
    Public Function Insert(ByVal pKodeDriver As Object, ByVal pKodeBus As Object, ByVal pKilometerInput As Object, ByVal pKilometerTerakhir As Object, ByVal pCB As Object, ByVal pCO As Object) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand() With {.Connection = New SqlConnection(ConnectionString), .CommandType = CommandType.Text, .CommandTimeout = CommandTimeout}
            Cmd.CommandText = FProcess_KilometerTerakhir_HistoryI
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KilometerTerakhir_HistoryI
        End If

        Try
            If SqlTransObj Is Nothing Then
				Cmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
				' IIf evaluates both branches, which is harmless here because neither has side
				' effects; Nothing becomes DBNull.Value, and any other value is passed through for
				' ADO.NET to convert to the declared SqlDbType.
				Cmd.Parameters(0).Value = IIf (pKodeDriver Is Nothing, DBNull.Value, pKodeDriver)
				Cmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
				Cmd.Parameters(1).Value = IIf (pKodeBus Is Nothing, DBNull.Value, pKodeBus)
				Cmd.Parameters.Add("@pKilometerInput", SqlDbType.Int)
				Cmd.Parameters(2).Value = IIf (pKilometerInput Is Nothing, DBNull.Value, pKilometerInput)
				Cmd.Parameters.Add("@pKilometerTerakhir", SqlDbType.Int)
				Cmd.Parameters(3).Value = IIf (pKilometerTerakhir Is Nothing, DBNull.Value, pKilometerTerakhir)
				Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
				Cmd.Parameters(4).Value = IIf (pCB Is Nothing, DBNull.Value, pCB)
				Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
				Cmd.Parameters(5).Value = IIf (pCO Is Nothing, DBNull.Value, pCO)
                ' This reader yields the newly inserted row from the SCOPE_IDENTITY() select, not
                ' an affected-row count.
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = IIf (pKodeDriver Is Nothing, DBNull.Value, pKodeDriver)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(1).Value = IIf (pKodeBus Is Nothing, DBNull.Value, pKodeBus)
				SqlTransObj.SqlCmd.Parameters.Add("@pKilometerInput", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(2).Value = IIf (pKilometerInput Is Nothing, DBNull.Value, pKilometerInput)
				SqlTransObj.SqlCmd.Parameters.Add("@pKilometerTerakhir", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(3).Value = IIf (pKilometerTerakhir Is Nothing, DBNull.Value, pKilometerTerakhir)
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(4).Value = IIf (pCB Is Nothing, DBNull.Value, pCB)
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(5).Value = IIf (pCO Is Nothing, DBNull.Value, pCO)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            ' SUCCESS only means no exception occurred; IsHasResult shows whether the inserted row
            ' was read back into Rows.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.Failed
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LAstExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    ''' Deletes by Id and leaves the removed row in Rows, because the batch selects it before
    ''' deleting.
    ''' </summary>
    Public Function DeleteByKey(ByVal pId As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand() With {.Connection = New SqlConnection(ConnectionString), .CommandType = CommandType.Text, .CommandTimeout = CommandTimeout}
            Cmd.CommandText = FProcess_KilometerTerakhir_HistoryD
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KilometerTerakhir_HistoryD
        End If

        Try
            If SqlTransObj Is Nothing Then
	            Cmd.Parameters.Add("@pId", SqlDbType.Int)
				Cmd.Parameters(0).Value = pId
				Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
				SqlTransObj.SqlCmd.Parameters.Clear()
	            SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(0).Value = pId
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' IsHasResult is False when no row had this Id; the status is still SUCCESS in that
            ' case.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.Failed
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LAstExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' The same Filter text is used in both the SELECT and the DELETE, so Rows lists exactly the
    ''' rows matched for deletion at that moment.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand() With {.Connection = New SqlConnection(ConnectionString), .CommandType = CommandType.Text, .CommandTimeout = CommandTimeout}
            Cmd.CommandText = String.Format(FProcess_KilometerTerakhir_HistoryDF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_KilometerTerakhir_HistoryDF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
				Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
				SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.Failed
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LAstExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Empties the table with TRUNCATE, running it through ExecuteReader like the other statements.
    ''' Rows is left empty afterwards.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand() With {.Connection = New SqlConnection(ConnectionString), .CommandType = CommandType.Text, .CommandTimeout = CommandTimeout}
            Cmd.CommandText = FProcess_KilometerTerakhir_HistoryT
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KilometerTerakhir_HistoryT
        End If

        Try
            If SqlTransObj Is Nothing Then
				Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
				SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.Failed
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LAstExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' First step of the two-step edit: it records the key, then loads the row into UpdateRow for
    ''' the caller to change before calling Update.
    ''' </summary>
    Public Function BeginUpdate(ByVal pId As Integer) As ExecutionResult
        ' pkId is stored before the query runs, so it is set even if loading fails and Update will
        ' still act on this key.
        pkId = pId
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand() With {.Connection = New SqlConnection(ConnectionString), .CommandType = CommandType.Text, .CommandTimeout = CommandTimeout}
            Cmd.CommandText = FProcess_KilometerTerakhir_HistorySK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KilometerTerakhir_HistorySK
        End If

        Try
            If SqlTransObj Is Nothing Then
	            Cmd.Parameters.Add("@pId", SqlDbType.Int)
				Cmd.Parameters(0).Value = pId
				Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
				SqlTransObj.SqlCmd.Parameters.Clear()
	            SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(0).Value = pId
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If


            ' Rows is cleared and not refilled here, so after BeginUpdate, RowCount is 0 and the
            ' Row property throws.
            Rows.Clear()
            ' A new UpdateRow keeps field values from an earlier edit from carrying over when the
            ' key matches nothing.
            UpdateRow = New Process_KilometerTerakhir_HistoryRow
            ' EMPTY is preset and switched to SUCCESS once a row is read; if several rows were
            ' returned, the last one read is what remains in UpdateRow.
            Result.Result = RESULTTYPE.EMPTY
            While Dr.Read
                ' NULL in the Id or kilometer columns becomes 0. The string columns are cast
                ' directly, so a NULL there raises InvalidCastException and the method reports
                ' Failed.
                If (Dr.IsDBNull(0)) Then
                    UpdateRow.Id = 0
                Else
                    UpdateRow.Id = CType(Dr.Item(0), Integer)
                End If
                UpdateRow.KodeDriver = CType(Dr.Item(1), String)
                UpdateRow.KodeBus = CType(Dr.Item(2), String)
                If (Dr.IsDBNull(3)) Then
                    UpdateRow.KilometerInput = 0
                Else
                    UpdateRow.KilometerInput = CType(Dr.Item(3), Integer)
                End If
                If (Dr.IsDBNull(4)) Then
                    UpdateRow.KilometerTerakhir = 0
                Else
                    UpdateRow.KilometerTerakhir = CType(Dr.Item(4), Integer)
                End If
                UpdateRow.CB = CType(Dr.Item(5), String)
                ' CO takes the raw column object, so a NULL arrives as DBNull.Value rather than
                ' being converted.
                UpdateRow.CO = Dr.Item(6)
                Result.Result = RESULTTYPE.SUCCESS
             End While

            Dr.Close() : Dr = Nothing
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.Failed
            If Dr IsNot Nothing Then Dr.Close()
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LAstExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Requires an earlier BeginUpdate with a nonzero key. Otherwise it returns a default
    ''' ExecutionResult and leaves LastExecutionResult unchanged.
    ''' </summary>
    Public Function Update() As ExecutionResult
        If pkId = 0 Then
            Return New ExecutionResult
        End If
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand() With {.Connection = New SqlConnection(ConnectionString), .CommandType = CommandType.Text, .CommandTimeout = CommandTimeout}
            Cmd.CommandText = FProcess_KilometerTerakhir_HistoryU
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KilometerTerakhir_HistoryU
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' In standalone mode this reloads Rows for the key and overwrites
                ' LastExecutionResult, which is replaced again at the end. It uses its own
                ' separate connection.
                GetDataByKey(pkId)
	            cmd.Parameters.Add("@pkId", SqlDbType.Int)
				Cmd.Parameters(0).Value = pkId
	            cmd.Parameters.Add("@ppkId", SqlDbType.Int)
				Cmd.Parameters(1).Value = UpdateRow.Id
	            cmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
				Cmd.Parameters(2).Value = UpdateRow.KodeDriver
	            cmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
				Cmd.Parameters(3).Value = UpdateRow.KodeBus
	            cmd.Parameters.Add("@pKilometerInput", SqlDbType.Int)
				' Boxing an Integer through CObj never yields Nothing, so the number itself, 0
				' included, is always sent rather than NULL.
				Cmd.Parameters(4).Value = IIf (CObj(UpdateRow.KilometerInput) Is Nothing, DBNull.Value, UpdateRow.KilometerInput)
	            cmd.Parameters.Add("@pKilometerTerakhir", SqlDbType.Int)
				Cmd.Parameters(5).Value = UpdateRow.KilometerTerakhir
	            cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
				Cmd.Parameters(6).Value = UpdateRow.CB
	            cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
				Cmd.Parameters(7).Value = UpdateRow.CO
                Dr = cmd.ExecuteReader(CommandBehaviour)
            Else
				SqlTransObj.SqlCmd.Parameters.Clear()
	            SqlTransObj.SqlCmd.Parameters.Add("@pkId", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(0).Value = pkId
	            SqlTransObj.SqlCmd.Parameters.Add("@ppkId", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.Id
	            SqlTransObj.SqlCmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.KodeDriver
	            SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.KodeBus
	            SqlTransObj.SqlCmd.Parameters.Add("@pKilometerInput", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(4).Value = IIf (CObj(UpdateRow.KilometerInput) Is Nothing, DBNull.Value, UpdateRow.KilometerInput)
	            SqlTransObj.SqlCmd.Parameters.Add("@pKilometerTerakhir", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(5).Value = UpdateRow.KilometerTerakhir
	            SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(6).Value = UpdateRow.CB
	            SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(7).Value = UpdateRow.CO
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' Rows receives the row as reselected after the update, so it shows the stored values.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
		            ' SUCCESS is set even when no row has pkId; in that case IsHasResult is False
		            ' and Rows is empty.
		            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.Failed
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LAstExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Both arguments are raw SQL fragments; for example SetValues "KilometerTerakhir = 1200" with
    ''' Filter "Id = 7" updates that row.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand() With {.Connection = New SqlConnection(ConnectionString), .CommandType = CommandType.Text, .CommandTimeout = CommandTimeout}
            Cmd.CommandText = String.Format(FProcess_KilometerTerakhir_HistoryUF, Filter, SetValues)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_KilometerTerakhir_HistoryUF, Filter, SetValues)
        End If

        Try
            If SqlTransObj Is Nothing Then
				Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
				SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' Because the SELECT comes first, Rows holds the matching rows as they were before
            ' SetValues was applied.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.Failed
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LAstExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Sends every queued InsertRow entry in one SqlBulkCopy operation instead of one INSERT per
    ''' row.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As New ExecutionResult
        Try
            Dim Tabel As New DataTable("Process_KilometerTerakhir_History")
            ' Columns are untyped and are not mapped by name, so SqlBulkCopy matches them to the
            ' destination by ordinal position; their order must match the table's column order.
            Tabel.Columns.Add("Id")
            Tabel.Columns.Add("KodeDriver")
            Tabel.Columns.Add("KodeBus")
            Tabel.Columns.Add("KilometerInput")
            Tabel.Columns.Add("KilometerTerakhir")
            Tabel.Columns.Add("CB")
            Tabel.Columns.Add("CO")
            Dim Row As Process_KilometerTerakhir_HistoryRow
            For Each Row In InsertRow
                ' RowArray has to supply seven values in the same order as the columns above, or
                ' the row is rejected or lands in the wrong columns.
                Tabel.Rows.Add(Row.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                ' The Using blocks close the connection and release the bulk copier even when
                ' WriteToServer throws.
                Using SqlConn As New SqlClient.SqlConnection(ConnectionString)
                SqlConn.Open()
                Using SqlBulk As New SqlBulkCopy(SqlConn)
                        SqlBulk.DestinationTableName = "Process_KilometerTerakhir_History"
                    SqlBulk.WriteToServer(Tabel)
                End Using
                    Tabel.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' The transaction overload enlists the bulk write in SqlTransObj's transaction, so
                ' the rows are committed or rolled back with it.
                Using SqlBulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    SqlBulk.DestinationTableName = "Process_KilometerTerakhir_History"
                SqlBulk.WriteToServer(Tabel)
            End Using
                Tabel.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
            End If
            ' The queue is cleared only after a successful write; on failure InsertRow keeps its
            ' rows, so a retry sends them again.
            InsertRow.Clear()
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.Failed
        End Try

        LAstExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Returns True when a row with this Id exists. As a side effect it replaces Rows and
    ''' LastExecutionResult through GetDataByKey.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pId As Integer) As Boolean
        Try
            ' GetDataByKey catches its own exceptions, so a failed query arrives here as
            ' IsHasResult False and the method returns False rather than throwing.
            If GetDataByKey(pId).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
	
    ''' <summary>
    ''' Reads columns by ordinal 0 to 6, so every SELECT feeding it must list Id, KodeDriver,
    ''' KodeBus, KilometerInput, KilometerTerakhir, CB, CO in that order.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlClient.SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read
        Dim Row As New Process_KilometerTerakhir_HistoryRow
                ' NULL Id and kilometer values become 0, the same rule BeginUpdate uses; a NULL in
                ' the string columns raises InvalidCastException, which the calling method turns
                ' into a Failed result.
                If (Dr.IsDBNull(0)) Then
                    Row.Id = 0
                Else
                    Row.Id = CType(Dr.Item(0), Integer)
                End If
                Row.KodeDriver = CType(Dr.Item(1), String)
                Row.KodeBus = CType(Dr.Item(2), String)
                If (Dr.IsDBNull(3)) Then
                    Row.KilometerInput = 0
                Else
                    Row.KilometerInput = CType(Dr.Item(3), Integer)
                End If
                If (Dr.IsDBNull(4)) Then
                    Row.KilometerTerakhir = 0
                Else
                    Row.KilometerTerakhir = CType(Dr.Item(4), Integer)
                End If
                Row.CB = CType(Dr.Item(5), String)
                Row.CO = Dr.Item(6)
        Rows.Add(Row)
        End While
        ' The return value becomes IsHasResult in the callers; for a two-row read it is True and
        ' RowCount is 2.
        If Rows.Count > 0 Then Return True Else Return False
    End Function

End Class
