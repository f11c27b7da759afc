Option Strict Off
Imports System.Data.SqlClient
Public Class Process_Test
#Region "Property"
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the own-connection path. With CloseConnection, closing the
    ''' reader also closes the connection, so the later explicit Close finds it already closed. The
    ''' shared-transaction path ignores this field, so the transaction's connection stays open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Every database method replaces this at its end, including the lookup inside IsKeyAvailable,
    ''' so it reflects whichever call ran last.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' AssignResult clears and refills this list, so each query replaces its contents rather than
    ''' appending; BeginUpdate clears it without refilling.
    ''' </summary>
    Public Rows As New List(Of Process_TestRow)
    ''' <summary>
    ''' Returns the first loaded row. When Rows is empty, List.Item(0) throws
    ''' ArgumentOutOfRangeException, so check RowCount or an EMPTY result first.
    ''' </summary>
    Public ReadOnly Property [Row] As Process_TestRow
        Get
            Return Rows.Item(0)
        End Get
    End Property
    Public ReadOnly Property [RowCount] As Integer
        Get
            Return Rows.Count
        End Get
    End Property
    ''' <summary>
    ''' Working copy for the BeginUpdate and Update pair: BeginUpdate loads the stored row here, the
    ''' caller edits its fields, and Update writes them back, including a changed CreatedOn.
    ''' </summary>
    Public UpdateRow As New Process_TestRow
    ''' <summary>
    ''' Staging list for BulkInsert. Rows stay here until a successful BulkInsert clears them; a
    ''' failed one leaves them in place.
    ''' </summary>
    Public InsertRow As New List(Of Process_TestRow)
    ''' <summary>
    ''' Pairs of raw column name and display name, used to relabel the table built by
    ''' Process_TestDataTable.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' Builds a new table on every read, so later changes to Rows appear on the next read, and
    ''' edits to a returned table never flow back into Rows.
    ''' </summary>
    Public ReadOnly Property Process_TestDataTable As DataTable
        Get
            Dim Dt As New DataTable("Process_Test")
            Dt.Columns.Add("CreatedOn", GetType(DateTime))
            Dt.Columns.Add("TestString", GetType(String))
            For Each r In Rows
                ' Two slots, index 0 and 1, in the same order as the columns added above, because
                ' Rows.Add maps the array by position.
                Dim o(1) As Object
                o(0) = r.CreatedOn
                o(1) = r.TestString
                Dt.Rows.Add(o)
            Next
            ' Rebuilds the rename list before each use, so the returned columns are labelled
            ' "Created On" and "Test String" instead of the raw names.
            PrepareNewColName()
            Return ReplaceColumnName(Dt, SubColNameList)
        End Get
    End Property
    ''' <summary>
    ''' Set only by the transaction constructor. Every method tests it to choose between borrowing
    ''' this object's command, connection and transaction, or opening its own connection from
    ''' ConnectionString.
    ''' </summary>
    Private SqlTransObj As SqlTrans
#End Region
#Region "NewColumnName"
    Public Sub PrepareNewColName()
        ' Clearing first keeps repeated calls from adding the same pairs twice.
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("CreatedOn", "Created On"))
        SubColNameList.Add(New SubsColName("TestString", "Test String"))
    End Sub
#End Region
#Region "ConstructContructor"
    ''' <summary>
    ''' Own-connection mode: SqlTransObj stays Nothing, so every call opens a connection, runs one
    ''' batch and closes it again.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub
    ''' <summary>
    ''' Shared mode: calls reuse the SqlTrans object's command, so several operations can run in one
    ''' transaction; this class never commits or rolls it back.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub
#End Region
#Region "Select"
    ''' <summary>
    ''' Key remembered by BeginUpdate and used by Update. It stays Nothing until BeginUpdate runs,
    ''' and while it is Nothing, Update sends nothing to the database.
    ''' </summary>
    Dim pkCreatedOn As DateTime?
    ''' <summary>
    ''' Fixed statement with no WHERE clause, used by GetData to load the whole table.
    ''' </summary>
    Dim FProcess_TestSA As String = "SELECT [CreatedOn], [TestString] FROM [Process_Test];"
    ''' <summary>
    ''' {0} is replaced verbatim by the caller's Filter text, so Filter must be a complete SQL
    ''' condition; Filter "TestString = 'a'" yields "... WHERE TestString = 'a';".
    ''' </summary>
    Dim FProcess_TestSAF As String = "SELECT [CreatedOn], [TestString] FROM [Process_Test] WHERE {0};"
    ''' <summary>
    ''' {1} takes the row limit and {0} the filter: GetDataFilterTopN("TestString IS NULL", 5)
    ''' produces "SELECT TOP 5 [CreatedOn], [TestString] FROM [Process_Test] WHERE TestString IS
    ''' NULL;".
    ''' </summary>
    Dim FProcess_TestSAFTOPN As String = "SELECT TOP {1} [CreatedOn], [TestString] FROM [Process_Test] WHERE {0};"
    ''' <summary>
    ''' Key lookup with a typed parameter instead of string formatting; both GetDataByKey and
    ''' BeginUpdate use it.
    ''' </summary>
    Dim FProcess_TestSK As String = "SELECT [CreatedOn], [TestString] FROM [Process_Test] WHERE [CreatedOn] = @pCreatedOn;"
    ''' <summary>
    ''' Loads every table row into Rows and reports SUCCESS, EMPTY or FAILED. The other query
    ''' methods follow the same sequence: open, execute, read, close.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Rslt As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        ' The command and connection are prepared and opened before the Try, so a bad connection
        ' string or an unreachable server throws to the caller instead of returning a FAILED
        ' result.
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FProcess_TestSA
            SqlCmd.Connection.Open()
        Else
            ' The shared command keeps whatever text and timeout a previous call left, so each
            ' method overwrites both before executing.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TestSA
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' The command is shared across calls, so parameters left by an earlier keyed call
                ' must be removed; this statement takes none.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' AssignResult replaces Rows with the reader's rows and returns whether there were
            ' any, which becomes IsHasResult.
            Rslt.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' EMPTY versus SUCCESS depends only on the row count, so a query that ran but matched
            ' nothing is not reported as a failure.
            If Rows.Count = 0 Then
                Rslt.Result = RESULTTYPE.EMPTY
            Else
                Rslt.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' The reader is still Nothing if ExecuteReader itself threw, hence the check before
            ' closing.
            If Dr IsNot Nothing Then Dr.Close()
            Rslt.MessageException = ex.Message
            Rslt.Result = RESULTTYPE.FAILED
        End Try
        ' Only a connection this method opened is closed; the shared transaction connection must
        ' stay open for later commands.
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = Rslt
        Return Rslt
    End Function
    ''' <summary>
    ''' Loads the rows whose CreatedOn equals the given value; IsKeyAvailable and Update both use it
    ''' as the single-key lookup.
    ''' </summary>
    Public Function GetDataByKey(ByVal pCreatedOn As Nullable(Of DateTime)) As ExecutionResult
        Dim Rslt As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FProcess_TestSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TestSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' The parameter is declared DateTime, so the value is sent typed rather than being
                ' formatted into the SQL text.
                SqlCmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                SqlCmd.Parameters(0).Value = pCreatedOn
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                ' On the shared command, parameters are cleared and re-added in the same order as
                ' in the other branch, so index 0 refers to @pCreatedOn.
                SqlTransObj.SqlCmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(0).Value = pCreatedOn
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            Rslt.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            If Rows.Count = 0 Then
                Rslt.Result = RESULTTYPE.EMPTY
            Else
                Rslt.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Rslt.MessageException = ex.Message
            Rslt.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = Rslt
        Return Rslt
    End Function
    ''' <summary>
    ''' Same flow as GetData, but the WHERE clause is the caller's Filter, inserted by String.Format
    ''' with no escaping or parameters.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Rslt As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FProcess_TestSAF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_TestSAF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            Rslt.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                Rslt.Result = RESULTTYPE.EMPTY
            Else
                Rslt.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Rslt.MessageException = ex.Message
            Rslt.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = Rslt
        Return Rslt
    End Function
    ''' <summary>
    ''' Adds a TOP limit to the filtered query. NumberOfRows is formatted as an integer, so it needs
    ''' no quoting.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim Rslt As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            ' Argument order matters: Filter fills {0} after WHERE, and NumberOfRows fills {1}
            ' after TOP.
            SqlCmd.CommandText = String.Format(FProcess_TestSAFTOPN, Filter, NumberOfRows)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_TestSAFTOPN, Filter, NumberOfRows)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            Rslt.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                Rslt.Result = RESULTTYPE.EMPTY
            Else
                Rslt.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Rslt.MessageException = ex.Message
            Rslt.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = Rslt
        Return Rslt
    End Function
#End Region
#Region "Insert"
    ''' <summary>
    ''' One batch inserts the row and then reads it back by CreatedOn. After Insert, Rows holds what
    ''' the database stored, plus any rows that already had the same CreatedOn.
    ''' </summary>
    Dim FProcess_TestI As String = "INSERT INTO [Process_Test] ([CreatedOn], [TestString]) VALUES (@pCreatedOn, @pTestString); SELECT [CreatedOn], [TestString] FROM [Process_Test] WHERE [CreatedOn] = @pCreatedOn;"
    ''' <summary>
    ''' Both parameters are untyped Object under Option Strict Off, so conversion to DateTime and
    ''' VarChar happens when the command executes; a value that cannot convert fails there and is
    ''' reported as FAILED.
    ''' </summary>
    Public Function Insert(ByVal pCreatedOn, ByVal pTestString) As ExecutionResult
        Dim Rslt As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FProcess_TestI
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TestI
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                ' IIf turns Nothing into DBNull.Value so the column is stored as NULL. With a NULL
                ' CreatedOn, the read-back WHERE [CreatedOn] = NULL matches nothing, and
                ' IsHasResult comes back False even though the insert ran.
                SqlCmd.Parameters(0).Value = IIf(pCreatedOn Is Nothing, DBNull.Value, pCreatedOn)
                SqlCmd.Parameters.Add("@pTestString", SqlDbType.VarChar)
                SqlCmd.Parameters(1).Value = IIf(pTestString Is Nothing, DBNull.Value, pTestString)
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pCreatedOn Is Nothing, DBNull.Value, pCreatedOn)
                SqlTransObj.SqlCmd.Parameters.Add("@pTestString", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTestString Is Nothing, DBNull.Value, pTestString)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            Rslt.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' SUCCESS here means the batch ran without error. It is not derived from the row
            ' count, so check IsHasResult for the read-back.
            Rslt.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Rslt.MessageException = ex.Message
            Rslt.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = Rslt
        Return Rslt
    End Function
#End Region
#Region "DeleteData"
    ''' <summary>
    ''' The SELECT runs before the DELETE in the same batch, so Rows ends up holding a copy of the
    ''' rows that are removed.
    ''' </summary>
    Dim FProcess_TestD As String = "SELECT [CreatedOn], [TestString] FROM [Process_Test] WHERE [CreatedOn] = @pCreatedOn; DELETE FROM [Process_Test] WHERE [CreatedOn] = @pCreatedOn;"
    ''' <summary>
    ''' {0} appears twice, so the preview SELECT and the DELETE both use the same Filter condition.
    ''' </summary>
    Dim FProcess_TestDF As String = "SELECT [CreatedOn], [TestString] FROM [Process_Test] WHERE {0}; DELETE FROM [Process_Test] WHERE {0};"
    ''' <summary>
    ''' Returns no result set, so after Truncate, Rows is empty and IsHasResult is False.
    ''' </summary>
    Dim FProcess_TestT As String = "TRUNCATE TABLE [Process_Test];"
    ''' <summary>
    ''' Deletes the rows with the given CreatedOn and reports SUCCESS whenever the batch runs,
    ''' matched or not; IsHasResult tells whether any row was there to delete.
    ''' </summary>
    Public Function DeleteByKey(ByVal pCreatedOn As Nullable(Of DateTime)) As ExecutionResult
        Dim Rslt As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FProcess_TestD
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TestD
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                SqlCmd.Parameters(0).Value = pCreatedOn
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(0).Value = pCreatedOn
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' AssignResult reads only the first result set, the pre-delete SELECT; closing the
            ' reader then processes the rest of the batch.
            Rslt.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            Rslt.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Rslt.MessageException = ex.Message
            Rslt.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = Rslt
        Return Rslt
    End Function
    ''' <summary>
    ''' Deletes every row matching the caller's condition after copying them into Rows; a condition
    ''' that matches nothing still reports SUCCESS.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Rslt As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FProcess_TestDF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_TestDF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            Rslt.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            Rslt.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Rslt.MessageException = ex.Message
            Rslt.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = Rslt
        Return Rslt
    End Function
    ''' <summary>
    ''' Empties the whole table with TRUNCATE TABLE, using the same reader-based flow as the other
    ''' methods even though no rows come back.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Rslt As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FProcess_TestT
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TestT
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' AssignResult still runs so that Rows is cleared, matching the now-empty table.
            Rslt.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            Rslt.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Rslt.MessageException = ex.Message
            Rslt.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = Rslt
        Return Rslt
    End Function
#End Region
#Region "Update"
    Dim FProcess_TestU As String = "UPDATE [Process_Test] SET [CreatedOn] = @ppkCreatedOn, [TestString] = @pTestString WHERE [CreatedOn] = @pkCreatedOn; SELECT [CreatedOn], [TestString] FROM [Process_Test] WHERE [CreatedOn] = @ppkCreatedOn;"
    ''' <summary>
    ''' {0} is the filter used by both statements and {1} the caller's SET list. The SELECT runs
    ''' first, so Rows receives the values as they were before the update.
    ''' </summary>
    Dim FProcess_TestUF As String = "SELECT [CreatedOn], [TestString] FROM [Process_Test] WHERE {0}; UPDATE [Process_Test] SET {1} WHERE {0};"
    ''' <summary>
    ''' Starts an edit: remembers the key for Update and copies the matching row into UpdateRow
    ''' rather than into Rows.
    ''' </summary>
    Public Function BeginUpdate(ByVal pCreatedOn As Nullable(Of DateTime)) As ExecutionResult
        ' Stored before the query runs, so the key is kept even when the lookup finds nothing or
        ' fails, and a later Update still uses it.
        pkCreatedOn = pCreatedOn
        Dim Rslt As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FProcess_TestSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TestSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                SqlCmd.Parameters(0).Value = pCreatedOn
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(0).Value = pCreatedOn
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' Rows is emptied and not refilled, so after BeginUpdate the loaded values exist only
            ' in UpdateRow.
            Rows.Clear()
            ' A new UpdateRow means no values from an earlier edit survive when the key matches
            ' nothing.
            UpdateRow = New Process_TestRow
            Rslt.Result = RESULTTYPE.EMPTY
            ' If several rows share the key, each pass overwrites UpdateRow, so the last row read
            ' is the one kept.
            While Dr.Read
                UpdateRow.CreatedOn = Dr(0)
                ' A NULL TestString becomes Nothing, which Update later turns back into DBNull.
                UpdateRow.TestString = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
                Rslt.Result = RESULTTYPE.SUCCESS
            End While
            Dr.Close()
            Dr = Nothing

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Rslt.MessageException = ex.Message
            Rslt.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = Rslt
        Return Rslt
    End Function
    ''' <summary>
    ''' Writes UpdateRow back to the row remembered by BeginUpdate, so BeginUpdate must run first
    ''' with a non-Nothing key.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' Without a remembered key, nothing is sent to the database and LastExecutionResult is
        ' left unchanged.
        If (pkCreatedOn Is Nothing) Then
            Return New ExecutionResult
        End If
        Dim x As New ExecutionResult
        Dim Rslt As ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FProcess_TestU
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TestU
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' On the own-connection path, the current stored row is first loaded into Rows
                ' over a separate connection. That also replaces LastExecutionResult; this
                ' update's own results overwrite both below.
                GetDataByKey(pkCreatedOn)
                SqlCmd.Parameters.Add("@pkCreatedOn", SqlDbType.DateTime)
                SqlCmd.Parameters(0).Value = pkCreatedOn
                SqlCmd.Parameters.Add("@ppkCreatedOn", SqlDbType.DateTime)
                ' The new key comes from the edited UpdateRow, while index 0 keeps the old key
                ' from BeginUpdate.
                SqlCmd.Parameters(1).Value = UpdateRow.CreatedOn
                SqlCmd.Parameters.Add("@pTestString", SqlDbType.VarChar)
                SqlCmd.Parameters(2).Value = IIf(UpdateRow.TestString Is Nothing, DBNull.Value, UpdateRow.TestString)
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkCreatedOn", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkCreatedOn
                SqlTransObj.SqlCmd.Parameters.Add("@ppkCreatedOn", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.CreatedOn
                SqlTransObj.SqlCmd.Parameters.Add("@pTestString", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.TestString Is Nothing, DBNull.Value, UpdateRow.TestString)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' AssignResult reads the post-update SELECT, so Rows shows the row as stored under its
            ' new key.
            x.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' Moving the remembered key to the new value lets a second Update on the same
            ' UpdateRow find the row after its key changed. On failure this line is skipped and
            ' the old key is kept.
            pkCreatedOn = UpdateRow.CreatedOn

            x.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            x.MessageException = ex.Message
            x.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = x

        Rslt = x


        Return Rslt
    End Function
#End Region

#Region "UpdateFilter"

    ''' <summary>
    ''' Runs a free-form update. Filter is the WHERE condition and SetValues the SET list, both
    ''' inserted as text, for example Filter "TestString IS NULL" with SetValues "[TestString] =
    ''' 'x'".
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Rslt As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FProcess_TestUF, Filter, SetValues)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_TestUF, Filter, SetValues)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' Rows receives the pre-update copy from the SELECT; a SUCCESS result does not say how
            ' many rows the UPDATE changed.
            Rslt.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            Rslt.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Rslt.MessageException = ex.Message
            Rslt.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = Rslt
        Return Rslt
    End Function

#End Region

#Region "BulkInsert"
    ''' <summary>
    ''' Sends every staged InsertRow to the table in a single SqlBulkCopy write, either over its own
    ''' connection or inside the shared transaction.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Rslt As New ExecutionResult
        Try
            Dim Dt As New DataTable("Process_Test")
            ' Columns added without a type default to String, so each value is held as text and
            ' converted to the destination column's type during the copy.
            Dt.Columns.Add("CreatedOn")
            Dt.Columns.Add("TestString")
            For Each r In InsertRow
                ' RowArray must give values in CreatedOn, TestString order: no column mappings are
                ' set, so SqlBulkCopy matches columns by position.
                Dt.Rows.Add(r.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                Using SqlCon As New SqlConnection(ConnectionString)
                    SqlCon.Open()
                    Using BC As New SqlBulkCopy(SqlCon)
                        BC.DestinationTableName = "Process_Test"
                        BC.WriteToServer(Dt)
                    End Using
                    Dt.Dispose()
                    Rslt.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Passing the shared connection and transaction enlists the bulk write in that
                ' transaction, so it is committed or rolled back together with the other work on
                ' it.
                Using BC As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    BC.DestinationTableName = "Process_Test"
                    BC.WriteToServer(Dt)
                End Using
                Dt.Dispose()
                Rslt.Result = RESULTTYPE.SUCCESS
            End If
            ' Cleared only after a successful write; an exception skips this line and leaves the
            ' staged rows for another attempt.
            InsertRow.Clear()
        Catch ex As Exception
            Rslt.MessageException = ex.Message
            Rslt.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = Rslt
        Return Rslt
    End Function
#End Region
#Region "Function Check Key Avaibility"
    ''' <summary>
    ''' Returns True when a row with this CreatedOn already exists. It runs a full GetDataByKey, so
    ''' Rows and LastExecutionResult are replaced as a side effect.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pCreatedOn As Nullable(Of DateTime)) As Boolean
        Try
            ' Only exceptions thrown outside GetDataByKey's own Try, such as a failed connection
            ' open, reach the handler below; query errors come back inside the result instead.
            If GetDataByKey(pCreatedOn).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Rethrown unchanged, so the caller sees the original exception and stack trace.
            Throw
        End Try
    End Function
#End Region
#Region "Function AssignResult"
    ''' <summary>
    ''' Shared reader-to-list step for every query method: it replaces Rows with the reader's rows
    ''' and reports whether any were read.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        ' Clearing first means an empty result leaves Rows empty instead of holding rows from an
        ' earlier call.
        Rows.Clear()
        ' Only the first result set is read. For batches such as Insert or DeleteByKey, that is
        ' the one SELECT they contain.
        While Dr.Read
            Dim r As New Process_TestRow
            ' Column positions follow the fixed SELECT order, CreatedOn then TestString; with
            ' Option Strict Off, the value is converted at run time.
            r.CreatedOn = Dr(0)
            ' The IsDBNull check maps a NULL TestString to Nothing instead of DBNull.Value.
            r.TestString = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            Rows.Add(r)
        End While
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region
End Class
