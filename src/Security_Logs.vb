Imports System.Data.SqlClient

''' <summary>
''' Wraps the Security_Logs table with the columns Id, LogTime, IdUser and Logs. Each query method
''' loads its result set into Rows through AssignResult and stores its ExecutionResult in
''' LastExecutionResult, so the instance holds only the rows of the latest call. An instance built
''' from a connection string opens and closes its own connection per call, while one built from a
''' SqlTrans runs every command on that object's shared SqlCmd.
''' </summary>
Public Class Security_Logs

    ''' <summary>
    ''' Read only when SqlTransObj is Nothing. The SqlTrans constructor leaves it empty, while
    ''' BulkInsert and every query method read it to open a fresh connection per call.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the per-call connection, and with the CloseConnection
    ''' default, closing the reader also closes that connection. The SqlTrans branch calls
    ''' ExecuteReader without it, so the shared connection stays open for the next command.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Replaced at the end of each data method. The pkId guard in Update and UpdateNoSelect returns
    ''' before this assignment, so after such an early return it still holds the previous call's
    ''' result.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    Public ReadOnly Property Row As Security_LogsRow
        Get
            ' Throws ArgumentOutOfRangeException when Rows is empty, so check RowCount or the
            ' returned Result before reading it. After Insert or Update it is the row that the
            ' trailing SELECT returned.
            Return Rows(0)
        End Get
    End Property

    ' Enable GetData to retrieve numbers of rows.
    Public ReadOnly Property RowCount As Integer
        Get
            ' Zero after InsertNoSelect, UpdateNoSelect and Truncate, whose SQL returns no result
            ' set. If ExecuteReader throws, AssignResult never runs and Rows keeps the previous
            ' call's rows.
            Return Rows.Count
        End Get
    End Property

    ' Enable GetData to retrieve a row.
    Public Rows As New List(Of Security_LogsRow)
    ''' <summary>
    ''' Holds the single row loaded by BeginUpdate; callers change its LogTime, IdUser and Logs
    ''' before calling Update or UpdateNoSelect, which send those three values. The WHERE clause key
    ''' comes from pkId, not from this row's Id.
    ''' </summary>
    Public UpdateRow As New Security_LogsRow
    ''' <summary>
    ''' Rows queued by the caller for BulkInsert. The list is cleared only after a successful bulk
    ''' copy, so a failed call leaves them in place for another attempt.
    ''' </summary>
    Public InsertRow As New List(Of Security_LogsRow)

    ' Data Table.
    Public ReadOnly Property Security_LogsDataTable As DataTable
        Get

            ' Built anew on every read from the current contents of Rows, so it reflects only the
            ' latest query, and later edits to Rows appear on the next read.
            Dim ldt As New DataTable("Security_Logs")

            ' Setup the columns
            ldt.Columns.Add("Id", GetType(System.Int32))
            ldt.Columns.Add("LogTime", GetType(System.DateTime))
            ldt.Columns.Add("IdUser", GetType(System.String))
            ldt.Columns.Add("Logs", GetType(System.String))

            ' Prepare for the value
            Dim lr As Security_LogsRow
            For Each lr In Rows
                ' Four slots, indexes 0 to 3, filled in the same order as the columns added above,
                ' because DataRowCollection.Add assigns an object array by position.
                Dim lra(3) As Object

                ' The Id column is typed Int32, so lr.Id must convert to Int32 or Rows.Add throws.
                lra(0) = lr.Id
                lra(1) = lr.LogTime
                lra(2) = lr.IdUser
                lra(3) = lr.Logs

                ldt.Rows.Add(lra)
            Next

            '-- Replace Column Names
            PrepareNewColName()

            ' PrepareNewColName must run first, so that SubColNameList holds the four pairs handed
            ' to Common.ReplaceColumnName together with the filled table.
            Return Common.ReplaceColumnName(ldt, SubColNameList)

        End Get
    End Property

    '-- Replace column name
    Private SubColNameList As New List(Of SubsColName)

    ''' <summary>
    ''' Clears the list before adding, so repeated reads of Security_LogsDataTable do not pile up
    ''' duplicate pairs. Each pair links a column name of the table to the string beside it, for
    ''' example LogTime to Log Time, while Id and Logs keep the same text.
    ''' </summary>
    Public Sub PrepareNewColName()

        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("Id", "Id"))
        SubColNameList.Add(New SubsColName("LogTime", "Log Time"))
        SubColNameList.Add(New SubsColName("IdUser", "Id User"))
        SubColNameList.Add(New SubsColName("Logs", "Logs"))

    End Sub

    '-- Transaction Sql
    Private SqlTransObj As SqlTrans

    '-- Private primary key.
    Private pkId As Integer = 0

    '-- Query Command.
    Private FSecurity_LogsSA As String = "SELECT [Id], [LogTime], [IdUser], [Logs] FROM [Security_Logs];"
    ''' <summary>
    ''' String.Format fills {0} with the caller's Filter text as given, and WHERE is always emitted,
    ''' so Filter must be a complete non-empty condition such as [IdUser] = 'a1'. An empty Filter
    ''' yields "WHERE ;" and the call returns FAILED.
    ''' </summary>
    Private FSecurity_LogsSAF As String = "SELECT [Id], [LogTime], [IdUser], [Logs] FROM [Security_Logs] WHERE {0};"
    ''' <summary>
    ''' {1} is the row limit and {0} the filter: GetDataFilterTopN("[Id] &gt; 10", 5) produces
    ''' SELECT TOP 5 [Id], [LogTime], [IdUser], [Logs] FROM [Security_Logs] WHERE [Id] &gt; 10;.
    ''' </summary>
    Private FSecurity_LogsSAFTOPN As String = "SELECT TOP {1} [Id], [LogTime], [IdUser], [Logs] FROM [Security_Logs] WHERE {0};"
    Private FSecurity_LogsSK As String = "SELECT [Id], [LogTime], [IdUser], [Logs] FROM [Security_Logs] WHERE [Id] = @pId;"

    '-- Insert Command.
    Private FSecurity_LogsI As String = "INSERT INTO [Security_Logs] ([LogTime], [IdUser], [Logs]) VALUES (@pLogTime, @pIdUser, @pLogs); SELECT [Id], [LogTime], [IdUser], [Logs] FROM [Security_Logs] WHERE [Id] = SCOPE_IDENTITY();"
    ''' <summary>
    ''' The trailing SELECT on SCOPE_IDENTITY() returns the newly inserted row, with its
    ''' server-assigned Id, as the reader's first result set, and AssignResult loads it into Rows.
    ''' The form below omits that SELECT, so Rows ends empty.
    ''' </summary>
    Private FSecurity_LogsI_NS As String = "INSERT INTO [Security_Logs] ([LogTime], [IdUser], [Logs]) VALUES (@pLogTime, @pIdUser, @pLogs);"

    '-- Delete Command.
    Private FSecurity_LogsD As String = "SELECT [Id], [LogTime], [IdUser], [Logs] FROM [Security_Logs] WHERE [Id] = @pId; DELETE FROM [Security_Logs] WHERE [Id] = @pId;"
    ''' <summary>
    ''' The SELECT runs before the DELETE and uses the same {0}, so the result set is a snapshot of
    ''' the rows about to be removed; Filter "[Id] &lt; 100" selects and then deletes the same set.
    ''' </summary>
    Private FSecurity_LogsDF As String = "SELECT [Id], [LogTime], [IdUser], [Logs] FROM [Security_Logs] WHERE {0}; DELETE FROM [Security_Logs] WHERE {0};"
    ''' <summary>
    ''' Returns no result set, so a successful Truncate leaves Rows empty and IsHasResult False.
    ''' </summary>
    Private FSecurity_LogsT As String = "TRUNCATE TABLE [Security_Logs];"

    '-- Update Command
    Private FSecurity_LogsU As String = "UPDATE [Security_Logs] SET [LogTime] = @pLogTime, [IdUser] = @pIdUser, [Logs] = @pLogs WHERE [Id] = @pkId; SELECT [Id], [LogTime], [IdUser], [Logs] FROM [Security_Logs] WHERE [Id] = @pkId;"
    Private FSecurity_LogsU_NS As String = "UPDATE [Security_Logs] SET [LogTime] = @pLogTime, [IdUser] = @pIdUser, [Logs] = @pLogs WHERE [Id] = @pkId;"
    ''' <summary>
    ''' {0} appears twice, so the SELECT reads the matching rows before the UPDATE changes them, and
    ''' Rows holds the old values. With Filter "[Id] = 3" and SetValues "[Logs] = 'x'" the batch is
    ''' SELECT ... WHERE [Id] = 3; UPDATE [Security_Logs] SET [Logs] = 'x' WHERE [Id] = 3;.
    ''' </summary>
    Private FSecurity_LogsUF As String = "SELECT [Id], [LogTime], [IdUser], [Logs] FROM [Security_Logs] WHERE {0}; UPDATE [Security_Logs] SET {1} WHERE {0};"

    '-- Constructor
    Public Sub New(pConnectionString As String)
        ' With this constructor SqlTransObj stays Nothing, so every method opens, uses and closes
        ' its own connection, and calls share nothing on the database side.
        ConnectionString = pConnectionString
    End Sub

    '-- Constructor
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        ' With this constructor every method rewrites CommandText, CommandTimeout and Parameters
        ' on SqlTransObj.SqlCmd, so calls on instances sharing one SqlTrans must run one at a
        ' time. Each method closes its reader before returning, which frees the connection for the
        ' next command.
        SqlTransObj = pSqlTransaction
    End Sub

    ' Get the data.
    Public Function GetData() As ExecutionResult

        '-- Variable needed.
        Dim lEr As New ExecutionResult
        ' Loads the whole table into Rows; Result is EMPTY when no rows came back and SUCCESS
        ' otherwise. The connection is opened before the Try, so a failure there reaches the
        ' caller as an exception instead of a FAILED result.
        Dim lSqlComm As SqlCommand = Nothing
        Dim lDr As SqlDataReader = Nothing

        '-- Preparing Sql Comamnd
        If SqlTransObj Is Nothing Then

            ' Open a New Conection
            lSqlComm = New SqlCommand
            ' A new SqlConnection per call. CommandBehaviour closes it with the reader and the
            ' lines after the Try close it again, so it is closed before the call returns on both
            ' success and failure.
            lSqlComm.Connection = New SqlConnection(ConnectionString)
            lSqlComm.CommandType = CommandType.Text
            lSqlComm.CommandTimeout = Common.CommandTimeout
            lSqlComm.CommandText = FSecurity_LogsSA
            lSqlComm.Connection.Open()

        Else

            ' Only the type, timeout and text of the shared command are set here; its connection
            ' and transaction are whatever SqlTransObj already holds.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_LogsSA

        End If

        '-- Executing Sql
        Try

            '-- Executing Sql
            If SqlTransObj Is Nothing Then
                ' No parameters are added on this path because FSecurity_LogsSA has none.
                lDr = lSqlComm.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command may still carry parameters from the previous call on the same
                ' SqlTrans, so they are cleared and none is sent with this statement.
                SqlTransObj.SqlCmd.Parameters.Clear()
                lDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            '-- Assign Execution Result
            lEr.IsHasResult = AssignResult(lDr)

            '-- Close datareader
            lDr.Close()
            ' The reader is closed before Result is decided. On the own-connection path
            ' CommandBehaviour closes the connection with it, and on the shared path this frees
            ' the connection for the next command.
            lDr = Nothing

            '-- Execution Result
            If Rows.Count = 0 Then
                ' Decided from Rows, which AssignResult just refilled, so this always agrees with
                ' IsHasResult.
                lEr.Result = RESULTTYPE.EMPTY
            Else
                lEr.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            ' ExecuteReader itself can throw and leave lDr Nothing; Rows then keeps whatever the
            ' previous call loaded.
            If lDr IsNot Nothing Then lDr.Close()

            lEr.MessageException = ex.Message
            lEr.Result = RESULTTYPE.FAILED

        End Try

        '-- Close connection
        If SqlTransObj Is Nothing Then
            ' Runs after the Try on both success and failure. Calling Close on a connection the
            ' reader already closed is allowed.
            lSqlComm.Connection.Close()
            lSqlComm.Dispose()
        End If

        LastExecutionResult = lEr
        Return lEr

    End Function

    ' Get the data by key.
    Public Function GetDataByKey(pId As Integer) As ExecutionResult

        '-- Variable needed.
        Dim lEr As New ExecutionResult
        ' Selects the single row whose Id equals pId. An unknown key gives EMPTY with Rows empty,
        ' which IsKeyAvailable relies on through IsHasResult.
        Dim lSqlComm As SqlCommand = Nothing
        Dim lDr As SqlDataReader = Nothing

        '-- Preparing Sql Comamnd
        If SqlTransObj Is Nothing Then

            ' Open a New Conection
            lSqlComm = New SqlCommand
            lSqlComm.Connection = New SqlConnection(ConnectionString)
            lSqlComm.CommandType = CommandType.Text
            lSqlComm.CommandTimeout = Common.CommandTimeout
            lSqlComm.CommandText = FSecurity_LogsSK
            lSqlComm.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_LogsSK

        End If

        '-- Executing Sql
        Try

            '-- Adding Parameter
            If SqlTransObj Is Nothing Then
                lSqlComm.Parameters.Add("@pId", SqlDbType.Int)
                ' Index 0 is the parameter just added, since the new command has no others.
                lSqlComm.Parameters(0).Value = pId
                lDr = lSqlComm.ExecuteReader(CommandBehaviour)
            Else
                ' Clear comes before Add, so the new @pId ends up at index 0, which the next line
                ' addresses by position.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pId
                lDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            '-- Assign Execution Result
            lEr.IsHasResult = AssignResult(lDr)

            '-- Close datareader
            lDr.Close()
            lDr = Nothing

            '-- Execution Result
            If Rows.Count = 0 Then
                lEr.Result = RESULTTYPE.EMPTY
            Else
                lEr.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If lDr IsNot Nothing Then lDr.Close()

            lEr.MessageException = ex.Message
            lEr.Result = RESULTTYPE.FAILED

        End Try

        '-- Close connection
        If SqlTransObj Is Nothing Then
            lSqlComm.Connection.Close()
            lSqlComm.Dispose()
        End If

        LastExecutionResult = lEr
        Return lEr

    End Function

    ' Get the data by Filter.
    Public Function GetDataFilter(Filter As String) As ExecutionResult

        '-- Variable needed.
        Dim lEr As New ExecutionResult
        ' Filter goes into the SQL text, not into a parameter, so the caller must supply valid
        ' T-SQL with any literal values quoted. A server syntax error comes back as FAILED with
        ' the server's message in MessageException.
        Dim lSqlComm As SqlCommand = Nothing
        Dim lDr As SqlDataReader = Nothing

        '-- Preparing Sql Comamnd
        If SqlTransObj Is Nothing Then

            ' Open a New Conection
            lSqlComm = New SqlCommand
            lSqlComm.Connection = New SqlConnection(ConnectionString)
            lSqlComm.CommandType = CommandType.Text
            lSqlComm.CommandTimeout = Common.CommandTimeout
            ' Only the template is parsed for placeholders, so braces inside Filter are copied
            ' literally.
            lSqlComm.CommandText = String.Format(FSecurity_LogsSAF, Filter)
            lSqlComm.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_LogsSAF, Filter)

        End If

        '-- Executing Sql
        Try

            '-- Executing Sql
            If SqlTransObj Is Nothing Then
                lDr = lSqlComm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                lDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            '-- Assign Execution Result
            lEr.IsHasResult = AssignResult(lDr)

            '-- Close datareader
            lDr.Close()
            lDr = Nothing

            '-- Execution Result
            If Rows.Count = 0 Then
                lEr.Result = RESULTTYPE.EMPTY
            Else
                lEr.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If lDr IsNot Nothing Then lDr.Close()

            lEr.MessageException = ex.Message
            lEr.Result = RESULTTYPE.FAILED

        End Try

        '-- Close connection
        If SqlTransObj Is Nothing Then
            lSqlComm.Connection.Close()
            lSqlComm.Dispose()
        End If

        LastExecutionResult = lEr
        Return lEr

    End Function

    ' Get the data by Filter and TopN.
    Public Function GetDataFilterTopN(Filter As String, NumberOfRows As Integer) As ExecutionResult

        '-- Variable needed.
        Dim lEr As New ExecutionResult
        ' Works like GetDataFilter with a TOP limit; NumberOfRows 0 returns no rows and gives
        ' EMPTY. The template has no ORDER BY, so when more than NumberOfRows rows match, the
        ' server decides which ones come back.
        Dim lSqlComm As SqlCommand = Nothing
        Dim lDr As SqlDataReader = Nothing

        '-- Preparing Sql Comamnd
        If SqlTransObj Is Nothing Then

            ' Open a New Conection
            lSqlComm = New SqlCommand
            lSqlComm.Connection = New SqlConnection(ConnectionString)
            lSqlComm.CommandType = CommandType.Text
            lSqlComm.CommandTimeout = Common.CommandTimeout
            lSqlComm.CommandText = String.Format(FSecurity_LogsSAFTOPN, Filter, NumberOfRows)
            lSqlComm.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_LogsSAFTOPN, Filter, NumberOfRows)

        End If

        '-- Executing Sql
        Try

            '-- Executing Sql
            If SqlTransObj Is Nothing Then
                lDr = lSqlComm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                lDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            '-- Assign Execution Result
            lEr.IsHasResult = AssignResult(lDr)

            '-- Close datareader
            lDr.Close()
            lDr = Nothing

            '-- Execution Result
            If Rows.Count = 0 Then
                lEr.Result = RESULTTYPE.EMPTY
            Else
                lEr.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If lDr IsNot Nothing Then lDr.Close()

            lEr.MessageException = ex.Message
            lEr.Result = RESULTTYPE.FAILED

        End Try

        '-- Close connection
        If SqlTransObj Is Nothing Then
            lSqlComm.Connection.Close()
            lSqlComm.Dispose()
        End If

        LastExecutionResult = lEr
        Return lEr

    End Function

    ' Insert the data.
    Public Function Insert(pLogTime As Object, pIdUser As Object, pLogs As Object) As ExecutionResult

        '-- Variable needed.
        Dim lEr As New ExecutionResult
        ' Adds one row and reports SUCCESS whenever no exception occurs, without checking a row
        ' count. Afterwards Rows and Row hold the new row as the trailing SELECT read it back.
        Dim lSqlComm As SqlCommand = Nothing
        Dim lDr As SqlDataReader = Nothing

        '-- Preparing Sql Comamnd
        If SqlTransObj Is Nothing Then

            ' Open a New Conection
            lSqlComm = New SqlCommand
            lSqlComm.Connection = New SqlConnection(ConnectionString)
            lSqlComm.CommandType = CommandType.Text
            lSqlComm.CommandTimeout = Common.CommandTimeout
            lSqlComm.CommandText = FSecurity_LogsI
            lSqlComm.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_LogsI

        End If

        '-- Executing Sql
        Try

            '-- Adding Parameter
            If SqlTransObj Is Nothing Then

                lSqlComm.Parameters.Add("@pLogTime", SqlDbType.DateTime)
                ' IIf evaluates both arguments and returns Object. A Nothing argument becomes
                ' DBNull.Value and is stored as NULL. Any other value is converted by SqlClient to
                ' DateTime, and a value it cannot convert raises an exception that is caught below
                ' as FAILED.
                lSqlComm.Parameters(0).Value = IIf(pLogTime Is Nothing, DBNull.Value, pLogTime)
                ' VarChar with no explicit size, so SqlClient sizes the parameter from the value
                ' it is given.
                lSqlComm.Parameters.Add("@pIdUser", SqlDbType.VarChar)
                lSqlComm.Parameters(1).Value = IIf(pIdUser Is Nothing, DBNull.Value, pIdUser)
                lSqlComm.Parameters.Add("@pLogs", SqlDbType.VarChar)
                lSqlComm.Parameters(2).Value = IIf(pLogs Is Nothing, DBNull.Value, pLogs)
                lDr = lSqlComm.ExecuteReader(CommandBehaviour)

            Else

                ' Parameters are cleared and re-added in the order @pLogTime, @pIdUser, @pLogs
                ' because the following lines set values by index 0, 1 and 2.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pLogTime", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pLogTime Is Nothing, DBNull.Value, pLogTime)
                SqlTransObj.SqlCmd.Parameters.Add("@pIdUser", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pIdUser Is Nothing, DBNull.Value, pIdUser)
                SqlTransObj.SqlCmd.Parameters.Add("@pLogs", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pLogs Is Nothing, DBNull.Value, pLogs)
                lDr = SqlTransObj.SqlCmd.ExecuteReader()

            End If

            '-- Assign Execution Result
            lEr.IsHasResult = AssignResult(lDr)

            '-- Close datareader
            lDr.Close()
            lDr = Nothing
            ' SUCCESS here means only that the batch ran without an exception; IsHasResult tells
            ' whether the read-back returned the row.
            lEr.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If lDr IsNot Nothing Then lDr.Close()

            lEr.MessageException = ex.Message
            lEr.Result = RESULTTYPE.FAILED

        End Try

        '-- Close connection
        If SqlTransObj Is Nothing Then
            lSqlComm.Connection.Close()
            lSqlComm.Dispose()
        End If

        LastExecutionResult = lEr
        Return lEr

    End Function

    ' Insert the data.
    Public Function InsertNoSelect(pLogTime As Object, pIdUser As Object, pLogs As Object) As ExecutionResult

        '-- Variable needed.
        Dim lEr As New ExecutionResult
        ' Runs the same insert without reading the row back. AssignResult clears Rows and
        ' IsHasResult is False even on success, so the server-assigned Id is not available from
        ' this instance.
        Dim lSqlComm As SqlCommand = Nothing
        Dim lDr As SqlDataReader = Nothing

        '-- Preparing Sql Comamnd
        If SqlTransObj Is Nothing Then

            ' Open a New Conection
            lSqlComm = New SqlCommand
            lSqlComm.Connection = New SqlConnection(ConnectionString)
            lSqlComm.CommandType = CommandType.Text
            lSqlComm.CommandTimeout = Common.CommandTimeout
            lSqlComm.CommandText = FSecurity_LogsI_NS
            lSqlComm.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_LogsI_NS

        End If

        '-- Executing Sql
        Try

            '-- Adding Parameter
            If SqlTransObj Is Nothing Then

                lSqlComm.Parameters.Add("@pLogTime", SqlDbType.DateTime)
                lSqlComm.Parameters(0).Value = IIf(pLogTime Is Nothing, DBNull.Value, pLogTime)
                lSqlComm.Parameters.Add("@pIdUser", SqlDbType.VarChar)
                lSqlComm.Parameters(1).Value = IIf(pIdUser Is Nothing, DBNull.Value, pIdUser)
                lSqlComm.Parameters.Add("@pLogs", SqlDbType.VarChar)
                lSqlComm.Parameters(2).Value = IIf(pLogs Is Nothing, DBNull.Value, pLogs)
                lDr = lSqlComm.ExecuteReader(CommandBehaviour)

            Else

                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pLogTime", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pLogTime Is Nothing, DBNull.Value, pLogTime)
                SqlTransObj.SqlCmd.Parameters.Add("@pIdUser", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pIdUser Is Nothing, DBNull.Value, pIdUser)
                SqlTransObj.SqlCmd.Parameters.Add("@pLogs", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pLogs Is Nothing, DBNull.Value, pLogs)
                lDr = SqlTransObj.SqlCmd.ExecuteReader()

            End If

            '-- Assign Execution Result
            lEr.IsHasResult = AssignResult(lDr)

            '-- Close datareader
            lDr.Close()
            lDr = Nothing
            ' Check Result here, not IsHasResult, which is False after every successful run of
            ' this statement.
            lEr.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If lDr IsNot Nothing Then lDr.Close()

            lEr.MessageException = ex.Message
            lEr.Result = RESULTTYPE.FAILED

        End Try

        '-- Close connection
        If SqlTransObj Is Nothing Then
            lSqlComm.Connection.Close()
            lSqlComm.Dispose()
        End If

        LastExecutionResult = lEr
        Return lEr

    End Function

    ' Delete the data by key.
    Public Function DeleteByKey(pId As Integer) As ExecutionResult

        '-- Variable needed.
        Dim lEr As New ExecutionResult
        ' Removes the row with Id pId and returns SUCCESS even when no row matched. IsHasResult
        ' and Rows, filled by the SELECT that runs first, show whether a row existed and what it
        ' held.
        Dim lSqlComm As SqlCommand = Nothing
        Dim lDr As SqlDataReader = Nothing

        '-- Preparing Sql Comamnd
        If SqlTransObj Is Nothing Then

            ' Open a New Conection
            lSqlComm = New SqlCommand
            lSqlComm.Connection = New SqlConnection(ConnectionString)
            lSqlComm.CommandType = CommandType.Text
            lSqlComm.CommandTimeout = Common.CommandTimeout
            lSqlComm.CommandText = FSecurity_LogsD
            lSqlComm.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_LogsD

        End If

        '-- Executing Sql
        Try

            '-- Adding Parameter
            If SqlTransObj Is Nothing Then
                lSqlComm.Parameters.Add("@pId", SqlDbType.Int)
                lSqlComm.Parameters(0).Value = pId
                lDr = lSqlComm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pId
                lDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            '-- Assign Execution Result
            lEr.IsHasResult = AssignResult(lDr)

            '-- Close datareader
            lDr.Close()
            lDr = Nothing
            ' As in Insert, SUCCESS does not mean a row was removed; use IsHasResult or RowCount
            ' for that.
            lEr.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If lDr IsNot Nothing Then lDr.Close()

            lEr.MessageException = ex.Message
            lEr.Result = RESULTTYPE.FAILED

        End Try

        '-- Close connection
        If SqlTransObj Is Nothing Then
            lSqlComm.Connection.Close()
            lSqlComm.Dispose()
        End If

        LastExecutionResult = lEr
        Return lEr

    End Function

    ' Delete the data by Filter.
    Public Function DeleteFilter(Filter As String) As ExecutionResult

        '-- Variable needed.
        Dim lEr As New ExecutionResult
        ' Deletes every row matching Filter, and Rows receives those rows before they are removed.
        ' Filter must be non-empty, as in GetDataFilter, since the template always emits WHERE.
        Dim lSqlComm As SqlCommand = Nothing
        Dim lDr As SqlDataReader = Nothing

        '-- Preparing Sql Comamnd
        If SqlTransObj Is Nothing Then

            ' Open a New Conection
            lSqlComm = New SqlCommand
            lSqlComm.Connection = New SqlConnection(ConnectionString)
            lSqlComm.CommandType = CommandType.Text
            lSqlComm.CommandTimeout = Common.CommandTimeout
            lSqlComm.CommandText = String.Format(FSecurity_LogsDF, Filter)
            lSqlComm.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_LogsDF, Filter)

        End If

        '-- Executing Sql
        Try

            '-- Executing Sql
            If SqlTransObj Is Nothing Then
                lDr = lSqlComm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                lDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            '-- Assign Execution Result
            lEr.IsHasResult = AssignResult(lDr)

            '-- Close datareader
            lDr.Close()
            lDr = Nothing
            ' Reached when the batch runs, even if Filter matched nothing; RowCount then shows 0.
            lEr.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If lDr IsNot Nothing Then lDr.Close()

            lEr.MessageException = ex.Message
            lEr.Result = RESULTTYPE.FAILED

        End Try

        '-- Close connection
        If SqlTransObj Is Nothing Then
            lSqlComm.Connection.Close()
            lSqlComm.Dispose()
        End If

        LastExecutionResult = lEr
        Return lEr

    End Function

    ' Delete the data in the Tabel
    Public Function Truncate() As ExecutionResult

        '-- Variable needed.
        Dim lEr As New ExecutionResult
        ' Empties the table. The reader sees no result set, so AssignResult clears Rows and
        ' IsHasResult is False.
        Dim lSqlComm As SqlCommand = Nothing
        Dim lDr As SqlDataReader = Nothing

        '-- Preparing Sql Comamnd
        If SqlTransObj Is Nothing Then

            ' Open a New Conection
            lSqlComm = New SqlCommand
            lSqlComm.Connection = New SqlConnection(ConnectionString)
            lSqlComm.CommandType = CommandType.Text
            lSqlComm.CommandTimeout = Common.CommandTimeout
            lSqlComm.CommandText = FSecurity_LogsT
            lSqlComm.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_LogsT

        End If

        '-- Executing Sql
        Try

            '-- Executing Sql
            If SqlTransObj Is Nothing Then
                lDr = lSqlComm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                lDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            '-- Assign Execution Result
            lEr.IsHasResult = AssignResult(lDr)

            '-- Close datareader
            lDr.Close()
            lDr = Nothing
            lEr.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If lDr IsNot Nothing Then lDr.Close()

            lEr.MessageException = ex.Message
            lEr.Result = RESULTTYPE.FAILED

        End Try

        '-- Close connection
        If SqlTransObj Is Nothing Then
            lSqlComm.Connection.Close()
            lSqlComm.Dispose()
        End If

        LastExecutionResult = lEr
        Return lEr

    End Function

    '-- Begin Update
    Public Function BeginUpdate(pId As Integer) As ExecutionResult

        ' pkId is stored before the query runs and keeps the value even when no row is found, so a
        ' following Update still targets pId. A pId of 0 leaves pkId at 0, which Update and
        ' UpdateNoSelect treat as not begun.
        pkId = pId
        '-- Variable needed.
        Dim lEr As New ExecutionResult
        Dim lSqlComm As SqlCommand = Nothing
        Dim lDr As SqlDataReader = Nothing

        '-- Preparing Sql Comamnd
        If SqlTransObj Is Nothing Then

            ' Open a New Conection
            lSqlComm = New SqlCommand
            lSqlComm.Connection = New SqlConnection(ConnectionString)
            lSqlComm.CommandType = CommandType.Text
            lSqlComm.CommandTimeout = Common.CommandTimeout
            lSqlComm.CommandText = FSecurity_LogsSK
            lSqlComm.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_LogsSK

        End If

        '-- Executing Sql
        Try

            '-- Adding Parameter
            If SqlTransObj Is Nothing Then
                lSqlComm.Parameters.Add("@pId", SqlDbType.Int)
                lSqlComm.Parameters(0).Value = pId
                lDr = lSqlComm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pId
                lDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            '-- Populating Variable
            Rows.Clear()
            ' Unlike the other reads, this loop fills UpdateRow and leaves Rows empty. A fresh
            ' UpdateRow means its fields stay at their defaults when no row is found.
            UpdateRow = New Security_LogsRow
            ' EMPTY is the starting value and switches to SUCCESS only inside the loop, so a
            ' missing key reports EMPTY.
            lEr.Result = RESULTTYPE.EMPTY
            ' Each row read overwrites UpdateRow's fields, so only the last row read remains.
            Do While lDr.Read()

                ' A NULL Id maps to 0 as in AssignResult, and each of the other three columns
                ' becomes Nothing when NULL.
                If lDr.IsDBNull(0) Then
                    UpdateRow.Id = 0
                Else
                    UpdateRow.Id = lDr(0)
                End If
                UpdateRow.LogTime = IIf(lDr.IsDBNull(1), Nothing, lDr(1))
                UpdateRow.IdUser = IIf(lDr.IsDBNull(2), Nothing, lDr(2))
                UpdateRow.Logs = IIf(lDr.IsDBNull(3), Nothing, lDr(3))
                lEr.Result = RESULTTYPE.SUCCESS
            Loop

            '-- Close datareader
            lDr.Close()
            lDr = Nothing

        Catch ex As Exception
            If lDr IsNot Nothing Then lDr.Close()

            lEr.MessageException = ex.Message
            lEr.Result = RESULTTYPE.FAILED

        End Try

        '-- Close connection
        If SqlTransObj Is Nothing Then
            lSqlComm.Connection.Close()
            lSqlComm.Dispose()
        End If

        LastExecutionResult = lEr
        Return lEr

    End Function

    '-- Update with Select
    Public Function Update() As ExecutionResult

        ' Checking whether begin update has been executed
        If pkId = 0 Then
            ' Returns a new, blank ExecutionResult without touching the database or
            ' LastExecutionResult when BeginUpdate has not set a non-zero key.
            Return New ExecutionResult
        End If

        '-- Variable needed.
        Dim lEr As New ExecutionResult
        ' Writes UpdateRow's LogTime, IdUser and Logs to the row whose Id is pkId and reads it
        ' back, so Rows and Row hold the stored values afterwards. Result is SUCCESS even if no
        ' row matched, in which case IsHasResult is False.
        Dim lSqlComm As SqlCommand = Nothing
        Dim lDr As SqlDataReader = Nothing

        '-- Preparing Sql Comamnd
        If SqlTransObj Is Nothing Then

            ' Open a New Conection
            lSqlComm = New SqlCommand
            lSqlComm.Connection = New SqlConnection(ConnectionString)
            lSqlComm.CommandType = CommandType.Text
            lSqlComm.CommandTimeout = Common.CommandTimeout
            lSqlComm.CommandText = FSecurity_LogsU
            lSqlComm.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_LogsU

        End If

        '-- Executing Sql
        Try

            '-- Adding Parameter
            If SqlTransObj Is Nothing Then

                ' Execute data by key
                GetDataByKey(pkId)

                ' The parameter positions 0 to 4 must stay in the order added, since each value is
                ' assigned by index right after its Add.
                lSqlComm.Parameters.Add("@pkId", SqlDbType.Int)
                lSqlComm.Parameters(0).Value = pkId
                lSqlComm.Parameters.Add("@ppkId", SqlDbType.Int)
                lSqlComm.Parameters(1).Value = UpdateRow.Id
                lSqlComm.Parameters.Add("@pLogTime", SqlDbType.DateTime)
                ' Any UpdateRow field left as Nothing is written as NULL, so a column BeginUpdate
                ' loaded as NULL stays NULL unless the caller sets it.
                lSqlComm.Parameters(2).Value = IIf(UpdateRow.LogTime Is Nothing, DBNull.Value, UpdateRow.LogTime)
                lSqlComm.Parameters.Add("@pIdUser", SqlDbType.VarChar)
                lSqlComm.Parameters(3).Value = IIf(UpdateRow.IdUser Is Nothing, DBNull.Value, UpdateRow.IdUser)
                lSqlComm.Parameters.Add("@pLogs", SqlDbType.VarChar)
                lSqlComm.Parameters(4).Value = IIf(UpdateRow.Logs Is Nothing, DBNull.Value, UpdateRow.Logs)
                lDr = lSqlComm.ExecuteReader(CommandBehaviour)

            Else

                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkId
                SqlTransObj.SqlCmd.Parameters.Add("@ppkId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.Id
                SqlTransObj.SqlCmd.Parameters.Add("@pLogTime", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.LogTime Is Nothing, DBNull.Value, UpdateRow.LogTime)
                SqlTransObj.SqlCmd.Parameters.Add("@pIdUser", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.IdUser Is Nothing, DBNull.Value, UpdateRow.IdUser)
                SqlTransObj.SqlCmd.Parameters.Add("@pLogs", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.Logs Is Nothing, DBNull.Value, UpdateRow.Logs)
                lDr = SqlTransObj.SqlCmd.ExecuteReader()

            End If

            '-- Assign Execution Result
            lEr.IsHasResult = AssignResult(lDr)

            '-- Close datareader
            lDr.Close()
            lDr = Nothing
            ' Set after the reader closes; an UPDATE that matched no row still reaches this line.
            lEr.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If lDr IsNot Nothing Then lDr.Close()

            lEr.MessageException = ex.Message
            lEr.Result = RESULTTYPE.FAILED

        End Try

        '-- Close connection
        If SqlTransObj Is Nothing Then
            lSqlComm.Connection.Close()
            lSqlComm.Dispose()
        End If

        LastExecutionResult = lEr
        Return lEr

    End Function

    '-- Update with No Select
    Public Function UpdateNoSelect() As ExecutionResult

        ' Checking whether begin update has been executed
        If pkId = 0 Then
            Return New ExecutionResult
        End If

        '-- Variable needed.
        Dim lEr As New ExecutionResult
        ' Runs the same update as Update without the read-back. AssignResult clears Rows and
        ' IsHasResult is False on success, so only Result shows the outcome.
        Dim lSqlComm As SqlCommand = Nothing
        Dim lDr As SqlDataReader = Nothing

        '-- Preparing Sql Comamnd
        If SqlTransObj Is Nothing Then

            ' Open a New Conection
            lSqlComm = New SqlCommand
            lSqlComm.Connection = New SqlConnection(ConnectionString)
            lSqlComm.CommandType = CommandType.Text
            lSqlComm.CommandTimeout = Common.CommandTimeout
            lSqlComm.CommandText = FSecurity_LogsU_NS
            lSqlComm.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_LogsU_NS

        End If

        '-- Executing Sql
        Try

            '-- Adding Parameter
            If SqlTransObj Is Nothing Then

                ' Execute data by key
                GetDataByKey(pkId)

                lSqlComm.Parameters.Add("@pkId", SqlDbType.Int)
                lSqlComm.Parameters(0).Value = pkId
                lSqlComm.Parameters.Add("@ppkId", SqlDbType.Int)
                lSqlComm.Parameters(1).Value = UpdateRow.Id
                lSqlComm.Parameters.Add("@pLogTime", SqlDbType.DateTime)
                lSqlComm.Parameters(2).Value = IIf(UpdateRow.LogTime Is Nothing, DBNull.Value, UpdateRow.LogTime)
                lSqlComm.Parameters.Add("@pIdUser", SqlDbType.VarChar)
                lSqlComm.Parameters(3).Value = IIf(UpdateRow.IdUser Is Nothing, DBNull.Value, UpdateRow.IdUser)
                lSqlComm.Parameters.Add("@pLogs", SqlDbType.VarChar)
                lSqlComm.Parameters(4).Value = IIf(UpdateRow.Logs Is Nothing, DBNull.Value, UpdateRow.Logs)
                lDr = lSqlComm.ExecuteReader(CommandBehaviour)

            Else

                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkId
                SqlTransObj.SqlCmd.Parameters.Add("@ppkId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.Id
                SqlTransObj.SqlCmd.Parameters.Add("@pLogTime", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.LogTime Is Nothing, DBNull.Value, UpdateRow.LogTime)
                SqlTransObj.SqlCmd.Parameters.Add("@pIdUser", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.IdUser Is Nothing, DBNull.Value, UpdateRow.IdUser)
                SqlTransObj.SqlCmd.Parameters.Add("@pLogs", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.Logs Is Nothing, DBNull.Value, UpdateRow.Logs)
                lDr = SqlTransObj.SqlCmd.ExecuteReader()

            End If

            '-- Assign Execution Result
            lEr.IsHasResult = AssignResult(lDr)

            '-- Close datareader
            lDr.Close()
            lDr = Nothing
            lEr.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If lDr IsNot Nothing Then lDr.Close()

            lEr.MessageException = ex.Message
            lEr.Result = RESULTTYPE.FAILED

        End Try

        '-- Close connection
        If SqlTransObj Is Nothing Then
            lSqlComm.Connection.Close()
            lSqlComm.Dispose()
        End If

        LastExecutionResult = lEr
        Return lEr

    End Function

    '-- Update with filter
    Public Function UpdateFilter(Filter As String, SetValues As String) As ExecutionResult

        '-- Variable needed.
        Dim lEr As New ExecutionResult
        ' Rows receives the matching rows as they were before SetValues was applied. Result is
        ' SUCCESS whenever the batch runs, even when Filter matched nothing.
        Dim lSqlComm As SqlCommand = Nothing
        Dim lDr As SqlDataReader = Nothing

        '-- Preparing Sql Comamnd
        If SqlTransObj Is Nothing Then

            ' Open a New Conection
            lSqlComm = New SqlCommand
            lSqlComm.Connection = New SqlConnection(ConnectionString)
            lSqlComm.CommandType = CommandType.Text
            lSqlComm.CommandTimeout = Common.CommandTimeout
            ' Both strings go into the SQL text as given. SetValues must be a valid SET list such
            ' as "[Logs] = 'x', [IdUser] = 'u2'", and Filter a non-empty condition.
            lSqlComm.CommandText = String.Format(FSecurity_LogsUF, Filter, SetValues)
            lSqlComm.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_LogsUF, Filter, SetValues)

        End If

        '-- Executing Sql
        Try

            '-- Executing Sql
            If SqlTransObj Is Nothing Then
                lDr = lSqlComm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                lDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            '-- Assign Execution Result
            lEr.IsHasResult = AssignResult(lDr)

            '-- Close datareader
            lDr.Close()
            lDr = Nothing
            lEr.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If lDr IsNot Nothing Then lDr.Close()

            lEr.MessageException = ex.Message
            lEr.Result = RESULTTYPE.FAILED

        End Try

        '-- Close connection
        If SqlTransObj Is Nothing Then
            lSqlComm.Connection.Close()
            lSqlComm.Dispose()
        End If

        LastExecutionResult = lEr
        Return lEr

    End Function

    ''' <summary>
    ''' Sends every row queued in InsertRow to the server in one SqlBulkCopy and leaves Rows
    ''' untouched. Unlike the other methods, the connection is opened inside the Try, so a failure
    ''' to open is reported as FAILED rather than thrown.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim lEr As New ExecutionResult

        Try

            '-- Create data table for bulking
            Dim dt As New DataTable("Security_Logs")

            ' Setup the columns
            dt.Columns.Add("Id")
            ' Columns added without a type are String columns. They are matched to the destination
            ' table by position, not by name.
            dt.Columns.Add("LogTime")
            dt.Columns.Add("IdUser")
            dt.Columns.Add("Logs")

            ' Insert row
            For Each lRow As Security_LogsRow In InsertRow
                ' RowArray's values are placed by position into Id, LogTime, IdUser and Logs, so
                ' it must yield them in that order with no more than four entries.
                dt.Rows.Add(lRow.RowArray)
            Next

            '-- Bulk
            If SqlTransObj Is Nothing Then
                Using scs As New SqlConnection(ConnectionString)
                    scs.Open()
                    ' Without explicit column mappings, SqlBulkCopy matches the DataTable's
                    ' columns to the destination table's columns by ordinal.
                    Using sbc As New SqlBulkCopy(scs)
                        sbc.DestinationTableName = "Security_Logs"
                        sbc.WriteToServer(dt)
                    End Using
                    ' Disposed inside the Using, after the copy, so the table is released before
                    ' the connection closes.
                    dt.Dispose()
                    lEr.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' The copy runs on the connection and transaction held by SqlTransObj, so the
                ' inserted rows commit or roll back with the rest of that transaction's work.
                Using sbc As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    sbc.DestinationTableName = "Security_Logs"
                    sbc.WriteToServer(dt)
                End Using
                dt.Dispose()
                lEr.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached on either branch only when WriteToServer did not throw. On the SqlTrans
            ' branch, a later rollback removes the rows from the table while the queue is already
            ' empty.
            InsertRow.Clear()

        Catch ex As Exception
            lEr.MessageException = ex.Message
            lEr.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = lEr
        Return lEr

    End Function

    ''' <summary>
    ''' Reports whether a row with Id pId exists by running GetDataByKey, which also replaces Rows
    ''' and LastExecutionResult. A connection that cannot be opened rethrows to the caller.
    ''' </summary>
    Public Function IsKeyAvailable(pId As Integer) As Boolean
        Try

            ' IsHasResult comes from AssignResult and is True exactly when at least one row was
            ' read.
            If GetDataByKey(pId).IsHasResult = True Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Throw without an argument rethrows the original exception with its stack trace
            ' intact.
            Throw
        End Try
    End Function

    ' Assigning result
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean

        ' Clearing Rows first makes each call replace rather than append. Only the reader's first
        ' result set is read, which for the delete and filter-update batches is the SELECT that
        ' runs before the change.
        Rows.Clear()
        While Dr.Read()

            Dim r As New Security_LogsRow

            ' A NULL Id becomes 0, the same value pkId uses for "no key". The other columns become
            ' Nothing, which Update turns back into DBNull when it sends them.
            If Dr.IsDBNull(0) Then
                r.Id = 0
            Else
                r.Id = Dr(0)
            End If
            ' IIf evaluates both branches, so Dr(1) is read even when the column is NULL. It then
            ' returns DBNull.Value, which is discarded in favour of Nothing.
            r.LogTime = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            r.IdUser = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
            r.Logs = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            Rows.Add(r)

        End While

        ' This return value becomes every IsHasResult: True for one or more rows, False for an
        ' empty or missing result set.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
