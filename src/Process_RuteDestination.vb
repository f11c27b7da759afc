Imports System.Data.SqlClient
''' <summary>
''' Wraps the Process_RuteDestination table. Every read and write runs one SQL batch, and any SELECT
''' in that batch is loaded into Rows through AssignResult, so after a write Rows shows the affected
''' records. The constructor picks one of two modes for every method. With a connection string, each
''' call opens and closes its own connection. With a SqlTrans object, each call reuses that object's
''' shared command and leaves the connection open.
''' </summary>
Public Class Process_RuteDestination
#Region "Table Adapter Initialization"
    ''' <summary>
    ''' Used only when no SqlTrans object is given; the SqlTrans constructor leaves it empty.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the own-connection path. With CloseConnection, closing the
    ''' reader also closes the connection, so the explicit Connection.Close after each call then
    ''' does nothing further, as SqlConnection.Close may be called on a closed connection.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Returns all nine columns in a fixed order. AssignResult reads them by ordinal 0 to 8, so
    ''' every SELECT text in this class must keep this column order.
    ''' </summary>
    Private FProcess_RuteDestinationSA As String = "SELECT [KodeRuteDestinasi], [KodeJadwalRute], [KodeDestinasi], [WaktuSampai], [NextDay], [CB], [CO], [MB], [MO] FROM [Process_RuteDestination];"
    ''' <summary>
    ''' {0} is raw WHERE text from the caller without the WHERE keyword, e.g. "[KodeDestinasi] =
    ''' 'X'" gives "... WHERE [KodeDestinasi] = 'X';".
    ''' </summary>
    Private FProcess_RuteDestinationSAF As String = "SELECT [KodeRuteDestinasi], [KodeJadwalRute], [KodeDestinasi], [WaktuSampai], [NextDay], [CB], [CO], [MB], [MO] FROM [Process_RuteDestination] WHERE {0};"
    ''' <summary>
    ''' {0} is the filter and {1} the row count, matching the argument order of String.Format in
    ''' GetDataFilterTopN even though {1} appears first in the text.
    ''' </summary>
    Private FProcess_RuteDestinationSAFTOPN As String = "SELECT TOP {1} [KodeRuteDestinasi], [KodeJadwalRute], [KodeDestinasi], [WaktuSampai], [NextDay], [CB], [CO], [MB], [MO] FROM [Process_RuteDestination] WHERE {0};"
    ''' <summary>
    ''' Single-key lookup shared by GetDataByKey and BeginUpdate; the key is sent as a VarChar
    ''' parameter.
    ''' </summary>
    Private FProcess_RuteDestinationSK As String = "SELECT [KodeRuteDestinasi], [KodeJadwalRute], [KodeDestinasi], [WaktuSampai], [NextDay], [CB], [CO], [MB], [MO] FROM [Process_RuteDestination] WHERE [KodeRuteDestinasi] = @pKodeRuteDestinasi;"
    ''' <summary>
    ''' The SELECT after the INSERT reads the new row back by its key, so Rows ends up holding the
    ''' row as the database stored it.
    ''' </summary>
    Private FProcess_RuteDestinationI As String = "INSERT INTO [Process_RuteDestination] ([KodeRuteDestinasi], [KodeJadwalRute], [KodeDestinasi], [WaktuSampai], [NextDay], [CB], [CO], [MB], [MO]) VALUES (@pKodeRuteDestinasi, @pKodeJadwalRute, @pKodeDestinasi, @pWaktuSampai, @pNextDay, @pCB, @pCO, @pMB, @pMO); SELECT [KodeRuteDestinasi], [KodeJadwalRute], [KodeDestinasi], [WaktuSampai], [NextDay], [CB], [CO], [MB], [MO] FROM [Process_RuteDestination] WHERE [KodeRuteDestinasi] = @pKodeRuteDestinasi;"
    ''' <summary>
    ''' The SELECT comes before the DELETE, so the reader returns the row as it was before removal.
    ''' </summary>
    Private FProcess_RuteDestinationD As String = "SELECT [KodeRuteDestinasi], [KodeJadwalRute], [KodeDestinasi], [WaktuSampai], [NextDay], [CB], [CO], [MB], [MO] FROM [Process_RuteDestination] WHERE [KodeRuteDestinasi] = @pKodeRuteDestinasi; DELETE FROM [Process_RuteDestination] WHERE [KodeRuteDestinasi] = @pKodeRuteDestinasi;"
    ''' <summary>
    ''' {0} appears twice, so the same filter text drives both the SELECT and the DELETE.
    ''' </summary>
    Private FProcess_RuteDestinationDF As String = "SELECT [KodeRuteDestinasi], [KodeJadwalRute], [KodeDestinasi], [WaktuSampai], [NextDay], [CB], [CO], [MB], [MO] FROM [Process_RuteDestination] WHERE {0}; DELETE FROM [Process_RuteDestination] WHERE {0};"
    ''' <summary>
    ''' Produces no result set, so Truncate always leaves Rows empty.
    ''' </summary>
    Private FProcess_RuteDestinationT As String = "TRUNCATE TABLE [Process_RuteDestination];"
    Private FProcess_RuteDestinationU As String = "UPDATE [Process_RuteDestination] SET [KodeRuteDestinasi] = @ppkKodeRuteDestinasi, [KodeJadwalRute] = @pKodeJadwalRute, [KodeDestinasi] = @pKodeDestinasi, [WaktuSampai] = @pWaktuSampai, [NextDay] = @pNextDay, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [KodeRuteDestinasi] = @pkKodeRuteDestinasi; SELECT [KodeRuteDestinasi], [KodeJadwalRute], [KodeDestinasi], [WaktuSampai], [NextDay], [CB], [CO], [MB], [MO] FROM [Process_RuteDestination] WHERE [KodeRuteDestinasi] = @ppkKodeRuteDestinasi;"
    ''' <summary>
    ''' The SELECT runs before the UPDATE, so Rows gets pre-update values; {1} is a raw SET list
    ''' such as "[NextDay] = '1'".
    ''' </summary>
    Private FProcess_RuteDestinationUF As String = "SELECT [KodeRuteDestinasi], [KodeJadwalRute], [KodeDestinasi], [WaktuSampai], [NextDay], [CB], [CO], [MB], [MO] FROM [Process_RuteDestination] WHERE {0}; UPDATE [Process_RuteDestination] SET {1} WHERE {0};"

    ''' <summary>
    ''' Own-connection mode: each method opens a fresh SqlConnection from this string and closes it
    ''' before returning.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode: all commands go through the given object's SqlCmd, and BulkInsert uses its
    ''' SqlCon and SqlTrn, so opening, committing and closing stay with the caller.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub
#End Region ' Table Adapter Initialization

#Region "Table Adapter Fill Method"
    ''' <summary>
    ''' Each command method stores its ExecutionResult here just before returning. Two cases leave
    ''' it unchanged: the early return in Update, and an exception from Connection.Open, which sits
    ''' outside the Try.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Shared by every method that calls AssignResult. Each such call clears it first, so it holds
    ''' only the output of the last batch's SELECT; BeginUpdate clears it as well.
    ''' </summary>
    Public Rows As New List(Of Process_RuteDestinationRow)
    Public ReadOnly Property Row() As Process_RuteDestinationRow
        Get
            ' Returns the first loaded row; on an empty Rows, List indexing throws
            ' ArgumentOutOfRangeException, so check RowCount or the Result first.
            Return Rows(0)
        End Get
    End Property
    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property
    ''' <summary>
    ''' Builds a new DataTable on each access from the current Rows, so edits made to the returned
    ''' table are not written back. CO and MO are typed Date; the other seven columns are String.
    ''' </summary>
    Public ReadOnly Property Process_RuteDestinationDataTable() As DataTable
        Get
            Dim dtObject As New DataTable("Process_RuteDestination")
            dtObject.Columns.Add("KodeRuteDestinasi", GetType(String))
            dtObject.Columns.Add("KodeJadwalRute", GetType(String))
            dtObject.Columns.Add("KodeDestinasi", GetType(String))
            dtObject.Columns.Add("WaktuSampai", GetType(String))
            dtObject.Columns.Add("NextDay", GetType(String))
            dtObject.Columns.Add("CB", GetType(String))
            dtObject.Columns.Add("CO", GetType(Date))
            dtObject.Columns.Add("MB", GetType(String))
            dtObject.Columns.Add("MO", GetType(Date))
            For Each rowProcess_RuteDestination In Rows
                ' The index order here must match the column order added above, since Rows.Add
                ' with an object array fills columns by position.
                Dim arrProcess_RuteDestination(8) As Object
                arrProcess_RuteDestination(0) = rowProcess_RuteDestination.KodeRuteDestinasi
                arrProcess_RuteDestination(1) = rowProcess_RuteDestination.KodeJadwalRute
                arrProcess_RuteDestination(2) = rowProcess_RuteDestination.KodeDestinasi
                arrProcess_RuteDestination(3) = rowProcess_RuteDestination.WaktuSampai
                arrProcess_RuteDestination(4) = rowProcess_RuteDestination.NextDay
                arrProcess_RuteDestination(5) = rowProcess_RuteDestination.CB
                arrProcess_RuteDestination(6) = rowProcess_RuteDestination.CO
                arrProcess_RuteDestination(7) = rowProcess_RuteDestination.MB
                arrProcess_RuteDestination(8) = rowProcess_RuteDestination.MO
                dtObject.Rows.Add(arrProcess_RuteDestination)
            Next
            ' Rebuilds the name pairs right before use so SubColNameList is current. The table and
            ' list then go to ReplaceColumnName, and its result is what callers receive.
            PrepareNewColName()
            Return ReplaceColumnName(dtObject, SubColNameList)
        End Get
    End Property
    ''' <summary>
    ''' Holds pairs of a stored column name and a spaced display name, filled by PrepareNewColName.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    Public Sub PrepareNewColName()
        ' Cleared first so that repeated calls, one per DataTable access, do not pile up duplicate
        ' pairs.
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodeRuteDestinasi", "Kode Rute Destinasi"))
        SubColNameList.Add(New SubsColName("KodeJadwalRute", "Kode Jadwal Rute"))
        SubColNameList.Add(New SubsColName("KodeDestinasi", "Kode Destinasi"))
        SubColNameList.Add(New SubsColName("WaktuSampai", "Waktu Sampai"))
        SubColNameList.Add(New SubsColName("NextDay", "Next Day"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub

#End Region ' Table Adapter Fill Method

#Region "Transaction Control"
    ''' <summary>
    ''' Nothing in own-connection mode; every method branches on this field to choose between a
    ''' private SqlCommand and the shared SqlCmd.
    ''' </summary>
    Private SqlTransObj As SqlTrans
#End Region ' Transaction Control

#Region "Table Adapter Select Method"
    ''' <summary>
    ''' Loads the whole table into Rows. Result is EMPTY for no rows, SUCCESS otherwise, and FAILED
    ''' with the exception text if execution or reading threw.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmdToExecute As SqlCommand = Nothing
        Dim readerResult As SqlDataReader = Nothing
        ' Connection.Open is outside the Try, so a failure to connect propagates to the caller
        ' instead of becoming a FAILED result.
        If SqlTransObj Is Nothing Then
            cmdToExecute = New SqlCommand
            cmdToExecute.Connection = New SqlConnection(ConnectionString)
            cmdToExecute.CommandType = CommandType.Text
            cmdToExecute.CommandTimeout = CommandTimeout
            cmdToExecute.CommandText = FProcess_RuteDestinationSA
            cmdToExecute.Connection.Open()
        Else
            ' The shared command is reconfigured on every call because other methods leave their
            ' own text and type on it.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_RuteDestinationSA
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' CommandBehaviour applies only here. The shared-command branch opens a default
                ' reader, so the transaction's connection stays open after the reader closes.
                readerResult = cmdToExecute.ExecuteReader(CommandBehaviour)
            Else
                ' Cleared because the shared command still carries parameters from the previous
                ' call, which would otherwise be sent again.
                SqlTransObj.SqlCmd.Parameters.Clear()
                readerResult = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult replaces Rows and reports whether any row came back, so IsHasResult and
            ' Rows.Count agree.
            execResult.IsHasResult = AssignResult(readerResult)
            ' Closed before the connection or shared command is reused; SqlClient allows only one
            ' open reader per connection unless MARS is enabled.
            readerResult.Close()
            readerResult = Nothing
            ' An empty table is reported as EMPTY, which is distinct from FAILED; only the Catch
            ' sets FAILED.
            If Rows.Count = 0 Then
                execResult.Result = RESULTTYPE.EMPTY
            Else
                execResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch exc As Exception
            ' With CloseConnection, closing the reader here also closes the connection. When
            ' ExecuteReader itself threw, the reader is Nothing and the Close below handles the
            ' connection.
            If readerResult IsNot Nothing Then readerResult.Close()
            execResult.MessageException = exc.Message
            execResult.Result = RESULTTYPE.FAILED

        End Try
        ' Only the private command is closed and disposed. In transaction mode the shared command
        ' and connection belong to the SqlTrans object and must survive for later calls.
        If SqlTransObj Is Nothing Then
            cmdToExecute.Connection.Close()
            cmdToExecute.Dispose()
        End If
        LastExecutionResult = execResult
        Return execResult
    End Function

    Public Function GetDataByKey(ByVal pKodeRuteDestinasi As String) As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmdToExecute As SqlCommand = Nothing
        Dim readerResult As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmdToExecute = New SqlCommand
            cmdToExecute.Connection = New SqlConnection(ConnectionString)
            cmdToExecute.CommandType = CommandType.Text
            cmdToExecute.CommandTimeout = CommandTimeout
            cmdToExecute.CommandText = FProcess_RuteDestinationSK
            cmdToExecute.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_RuteDestinationSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Parameters are added and then set by index; index 0 is valid only because this
                ' is the first and only parameter.
                cmdToExecute.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                cmdToExecute.Parameters(0).Value = pKodeRuteDestinasi
                readerResult = cmdToExecute.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeRuteDestinasi
                readerResult = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            execResult.IsHasResult = AssignResult(readerResult)
            readerResult.Close()
            readerResult = Nothing
            If Rows.Count = 0 Then
                execResult.Result = RESULTTYPE.EMPTY
            Else
                execResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch exc As Exception
            If readerResult IsNot Nothing Then readerResult.Close()
            execResult.MessageException = exc.Message
            execResult.Result = RESULTTYPE.FAILED

        End Try
        If SqlTransObj Is Nothing Then
            cmdToExecute.Connection.Close()
            cmdToExecute.Dispose()
        End If
        LastExecutionResult = execResult
        Return execResult
    End Function

    ''' <summary>
    ''' Loads rows matching a caller-written WHERE clause. The filter is pasted into the SQL text,
    ''' not bound, so string literals in it need their own quotes, e.g. [KodeDestinasi] = 'X'.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmdToExecute As SqlCommand = Nothing
        Dim readerResult As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmdToExecute = New SqlCommand
            cmdToExecute.Connection = New SqlConnection(ConnectionString)
            cmdToExecute.CommandType = CommandType.Text
            cmdToExecute.CommandTimeout = CommandTimeout
            ' Both branches format the text the same way, so the filter behaves identically in
            ' either mode.
            cmdToExecute.CommandText = String.Format(FProcess_RuteDestinationSAF, Filter)
            cmdToExecute.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_RuteDestinationSAF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                readerResult = cmdToExecute.ExecuteReader(CommandBehaviour)
            Else
                ' Parameters are cleared even though none are added, so leftovers from an earlier
                ' call are not sent with this batch.
                SqlTransObj.SqlCmd.Parameters.Clear()
                readerResult = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            execResult.IsHasResult = AssignResult(readerResult)
            readerResult.Close()
            readerResult = Nothing
            If Rows.Count = 0 Then
                execResult.Result = RESULTTYPE.EMPTY
            Else
                execResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch exc As Exception
            If readerResult IsNot Nothing Then readerResult.Close()
            execResult.MessageException = exc.Message
            execResult.Result = RESULTTYPE.FAILED

        End Try
        If SqlTransObj Is Nothing Then
            cmdToExecute.Connection.Close()
            cmdToExecute.Dispose()
        End If
        LastExecutionResult = execResult
        Return execResult
    End Function

    ''' <summary>
    ''' Works like GetDataFilter but caps the row count with TOP; e.g. Filter "1=1" with
    ''' NumberOfRows 5 gives "SELECT TOP 5 ... WHERE 1=1;". With no ORDER BY, the server chooses
    ''' which rows come back.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmdToExecute As SqlCommand = Nothing
        Dim readerResult As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmdToExecute = New SqlCommand
            cmdToExecute.Connection = New SqlConnection(ConnectionString)
            cmdToExecute.CommandType = CommandType.Text
            cmdToExecute.CommandTimeout = CommandTimeout
            cmdToExecute.CommandText = String.Format(FProcess_RuteDestinationSAFTOPN, Filter, NumberOfRows)
            cmdToExecute.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_RuteDestinationSAFTOPN, Filter, NumberOfRows)
        End If
        Try
            If SqlTransObj Is Nothing Then
                readerResult = cmdToExecute.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                readerResult = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            execResult.IsHasResult = AssignResult(readerResult)
            readerResult.Close()
            readerResult = Nothing
            If Rows.Count = 0 Then
                execResult.Result = RESULTTYPE.EMPTY
            Else
                execResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch exc As Exception
            If readerResult IsNot Nothing Then readerResult.Close()
            execResult.MessageException = exc.Message
            execResult.Result = RESULTTYPE.FAILED

        End Try
        If SqlTransObj Is Nothing Then
            cmdToExecute.Connection.Close()
            cmdToExecute.Dispose()
        End If
        LastExecutionResult = execResult
        Return execResult
    End Function

#End Region ' Table Adapter Select Method

#Region "Table Adapter Insert Method"
    ''' <summary>
    ''' Inserts one row from nine loose values and reloads it into Rows through the trailing SELECT.
    ''' Result is SUCCESS whenever no exception occurs, so IsHasResult is the check that the row was
    ''' read back.
    ''' </summary>
    Public Function Insert(ByVal pKodeRuteDestinasi As Object _
                           , ByVal pKodeJadwalRute As Object _
                           , ByVal pKodeDestinasi As Object _
                           , ByVal pWaktuSampai As Object _
                           , ByVal pNextDay As Object _
                           , ByVal pCB As Object _
                           , ByVal pCO As Object _
                           , ByVal pMB As Object _
                           , ByVal pMO As Object _
                           ) As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmdToExecute As SqlCommand = Nothing
        Dim readerResult As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmdToExecute = New SqlCommand
            cmdToExecute.Connection = New SqlConnection(ConnectionString)
            cmdToExecute.CommandType = CommandType.Text
            cmdToExecute.CommandTimeout = CommandTimeout
            cmdToExecute.CommandText = FProcess_RuteDestinationI
            cmdToExecute.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_RuteDestinationI
        End If
        Try
            If SqlTransObj Is Nothing Then
                cmdToExecute.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                ' IIf maps Nothing to DBNull.Value, since SqlClient treats a parameter whose Value
                ' is Nothing as not supplied. Both branches of IIf are evaluated, which has no
                ' side effect here.
                cmdToExecute.Parameters(0).Value = IIf(pKodeRuteDestinasi Is Nothing, DBNull.Value, pKodeRuteDestinasi)
                cmdToExecute.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                cmdToExecute.Parameters(1).Value = IIf(pKodeJadwalRute Is Nothing, DBNull.Value, pKodeJadwalRute)
                cmdToExecute.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                cmdToExecute.Parameters(2).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                cmdToExecute.Parameters.Add("@pWaktuSampai", SqlDbType.VarChar)
                cmdToExecute.Parameters(3).Value = IIf(pWaktuSampai Is Nothing, DBNull.Value, pWaktuSampai)
                cmdToExecute.Parameters.Add("@pNextDay", SqlDbType.VarChar)
                cmdToExecute.Parameters(4).Value = IIf(pNextDay Is Nothing, DBNull.Value, pNextDay)
                cmdToExecute.Parameters.Add("@pCB", SqlDbType.VarChar)
                cmdToExecute.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                ' CO and MO are DateTime parameters and the rest are VarChar; a value that cannot
                ' convert to its type makes execution throw into the Catch.
                cmdToExecute.Parameters.Add("@pCO", SqlDbType.DateTime)
                cmdToExecute.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                cmdToExecute.Parameters.Add("@pMB", SqlDbType.VarChar)
                cmdToExecute.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                cmdToExecute.Parameters.Add("@pMO", SqlDbType.DateTime)
                cmdToExecute.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                readerResult = cmdToExecute.ExecuteReader(CommandBehaviour)
            Else
                ' Mirrors the branch above on the shared command; the parameter indices must stay
                ' in step with the Add order in both branches.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeRuteDestinasi Is Nothing, DBNull.Value, pKodeRuteDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodeJadwalRute Is Nothing, DBNull.Value, pKodeJadwalRute)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuSampai", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pWaktuSampai Is Nothing, DBNull.Value, pWaktuSampai)
                SqlTransObj.SqlCmd.Parameters.Add("@pNextDay", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pNextDay Is Nothing, DBNull.Value, pNextDay)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                readerResult = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows receives the row found by the trailing SELECT; IsHasResult False means no row
            ' with that key existed after the INSERT.
            execResult.IsHasResult = AssignResult(readerResult)
            readerResult.Close()
            readerResult = Nothing
            ' SUCCESS is set for any batch that completed; only IsHasResult reflects the
            ' read-back.
            execResult.Result = RESULTTYPE.SUCCESS
        Catch exc As Exception
            If readerResult IsNot Nothing Then readerResult.Close()
            execResult.MessageException = exc.Message
            execResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            cmdToExecute.Connection.Close()
            cmdToExecute.Dispose()
        End If
        LastExecutionResult = execResult
        Return execResult
    End Function

#End Region ' Table Adapter Insert Method

#Region "Table Adapter Delete Method"
    ''' <summary>
    ''' Deletes one row by key. The batch's leading SELECT loads the row into Rows first, so
    ''' afterwards Rows holds what was removed; a missing key still yields SUCCESS with IsHasResult
    ''' False.
    ''' </summary>
    Public Function DeleteByKey(ByVal pKodeRuteDestinasi As String) As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmdToExecute As SqlCommand = Nothing
        Dim readerResult As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmdToExecute = New SqlCommand
            cmdToExecute.Connection = New SqlConnection(ConnectionString)
            cmdToExecute.CommandType = CommandType.Text
            cmdToExecute.CommandTimeout = CommandTimeout
            cmdToExecute.CommandText = FProcess_RuteDestinationD
            cmdToExecute.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_RuteDestinationD
        End If
        Try
            If SqlTransObj Is Nothing Then
                cmdToExecute.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                cmdToExecute.Parameters(0).Value = pKodeRuteDestinasi
                readerResult = cmdToExecute.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeRuteDestinasi
                readerResult = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' The rows read here come from the SELECT that precedes the DELETE in the batch.
            execResult.IsHasResult = AssignResult(readerResult)
            readerResult.Close()
            readerResult = Nothing
            execResult.Result = RESULTTYPE.SUCCESS
        Catch exc As Exception
            If readerResult IsNot Nothing Then readerResult.Close()
            execResult.MessageException = exc.Message
            execResult.Result = RESULTTYPE.FAILED

        End Try
        If SqlTransObj Is Nothing Then
            cmdToExecute.Connection.Close()
            cmdToExecute.Dispose()
        End If
        LastExecutionResult = execResult
        Return execResult
    End Function

    ''' <summary>
    ''' Deletes every row matching the raw filter text. Rows receives the rows the same filter
    ''' selected just before the DELETE ran.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmdToExecute As SqlCommand = Nothing
        Dim readerResult As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmdToExecute = New SqlCommand
            cmdToExecute.Connection = New SqlConnection(ConnectionString)
            cmdToExecute.CommandType = CommandType.Text
            cmdToExecute.CommandTimeout = CommandTimeout
            ' The single filter argument fills both {0} places in the batch.
            cmdToExecute.CommandText = String.Format(FProcess_RuteDestinationDF, Filter)
            cmdToExecute.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_RuteDestinationDF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                readerResult = cmdToExecute.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                readerResult = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            execResult.IsHasResult = AssignResult(readerResult)
            readerResult.Close()
            readerResult = Nothing
            execResult.Result = RESULTTYPE.SUCCESS
        Catch exc As Exception
            If readerResult IsNot Nothing Then readerResult.Close()
            execResult.MessageException = exc.Message
            execResult.Result = RESULTTYPE.FAILED

        End Try
        If SqlTransObj Is Nothing Then
            cmdToExecute.Connection.Close()
            cmdToExecute.Dispose()
        End If
        LastExecutionResult = execResult
        Return execResult
    End Function

    ''' <summary>
    ''' Empties the table. TRUNCATE returns no rows, so AssignResult only clears Rows, and
    ''' IsHasResult comes back False even on success.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmdToExecute As SqlCommand = Nothing
        Dim readerResult As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmdToExecute = New SqlCommand
            cmdToExecute.Connection = New SqlConnection(ConnectionString)
            cmdToExecute.CommandType = CommandType.Text
            cmdToExecute.CommandTimeout = CommandTimeout
            cmdToExecute.CommandText = FProcess_RuteDestinationT
            cmdToExecute.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_RuteDestinationT
        End If
        Try
            If SqlTransObj Is Nothing Then
                readerResult = cmdToExecute.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                readerResult = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            execResult.IsHasResult = AssignResult(readerResult)
            readerResult.Close()
            readerResult = Nothing
            execResult.Result = RESULTTYPE.SUCCESS
        Catch exc As Exception
            If readerResult IsNot Nothing Then readerResult.Close()
            execResult.MessageException = exc.Message
            execResult.Result = RESULTTYPE.FAILED

        End Try
        If SqlTransObj Is Nothing Then
            cmdToExecute.Connection.Close()
            cmdToExecute.Dispose()
        End If
        LastExecutionResult = execResult
        Return execResult
    End Function

#End Region ' Table Adapter Delete Method

#Region "Table Adapter Update Method"
    ''' <summary>
    ''' Key of the row being edited. BeginUpdate sets it, Update uses it to find the row, and a
    ''' successful Update moves it to the new key.
    ''' </summary>
    Private pkKodeRuteDestinasi As String = Nothing

    ''' <summary>
    ''' Edit buffer: BeginUpdate fills it from the database, the caller changes its properties, and
    ''' Update writes every column back from it.
    ''' </summary>
    Public UpdateRow As New Process_RuteDestinationRow
    ''' <summary>
    ''' Starts an edit session. The key is stored before the query runs, so it stays set even when
    ''' the row is missing or the read fails, and a later Update then targets that key.
    ''' </summary>
    Public Function BeginUpdate(ByVal pKodeRuteDestinasi As String) As ExecutionResult
        pkKodeRuteDestinasi = pKodeRuteDestinasi
        Dim execResult As New ExecutionResult
        Dim cmdToExecute As SqlCommand = Nothing
        Dim readerResult As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmdToExecute = New SqlCommand
            cmdToExecute.Connection = New SqlConnection(ConnectionString)
            cmdToExecute.CommandType = CommandType.Text
            cmdToExecute.CommandTimeout = CommandTimeout
            cmdToExecute.CommandText = FProcess_RuteDestinationSK
            cmdToExecute.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_RuteDestinationSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                cmdToExecute.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                cmdToExecute.Parameters(0).Value = pKodeRuteDestinasi
                readerResult = cmdToExecute.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeRuteDestinasi
                readerResult = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows is cleared but not refilled, since BeginUpdate loads only into UpdateRow; Row
            ' and RowCount show no data afterwards.
            Rows.Clear()
            ' A new object is created on each call, so a reference a caller kept to the previous
            ' UpdateRow no longer feeds Update.
            UpdateRow = New Process_RuteDestinationRow
            ' Starts as EMPTY and turns SUCCESS on the first row read. If several rows matched,
            ' each overwrites UpdateRow and the last one remains.
            execResult.Result = RESULTTYPE.EMPTY
            While readerResult.Read
                ' Column 0 is taken without a DBNull check, while the other columns map DBNull to
                ' Nothing.
                UpdateRow.KodeRuteDestinasi = readerResult(0)
                UpdateRow.KodeJadwalRute = IIf(readerResult.IsDBNull(1), Nothing, readerResult(1))
                UpdateRow.KodeDestinasi = IIf(readerResult.IsDBNull(2), Nothing, readerResult(2))
                UpdateRow.WaktuSampai = IIf(readerResult.IsDBNull(3), Nothing, readerResult(3))
                UpdateRow.NextDay = IIf(readerResult.IsDBNull(4), Nothing, readerResult(4))
                UpdateRow.CB = IIf(readerResult.IsDBNull(5), Nothing, readerResult(5))
                UpdateRow.CO = IIf(readerResult.IsDBNull(6), Nothing, readerResult(6))
                UpdateRow.MB = IIf(readerResult.IsDBNull(7), Nothing, readerResult(7))
                UpdateRow.MO = IIf(readerResult.IsDBNull(8), Nothing, readerResult(8))
                execResult.Result = RESULTTYPE.SUCCESS
            End While
            readerResult.Close()
            readerResult = Nothing
        Catch exc As Exception
            If readerResult IsNot Nothing Then readerResult.Close()
            execResult.MessageException = exc.Message
            execResult.Result = RESULTTYPE.FAILED

        End Try
        If SqlTransObj Is Nothing Then
            cmdToExecute.Connection.Close()
            cmdToExecute.Dispose()
        End If
        LastExecutionResult = execResult
        Return execResult
    End Function

    ''' <summary>
    ''' Writes UpdateRow back to the row picked by pkKodeRuteDestinasi, so BeginUpdate must run
    ''' first. Example: BeginUpdate("A"), set UpdateRow.KodeRuteDestinasi to "B", then call Update.
    ''' The row keyed A is rewritten with key B, Rows reloads it by B, and the stored key becomes B.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' For a String, = Nothing is also True for an empty key, so both cases skip the database;
        ' this bare ExecutionResult is not stored in LastExecutionResult.
        If pkKodeRuteDestinasi = Nothing Then
            Return New ExecutionResult()
        End If
        Dim execResult As New ExecutionResult
        Dim cmdToExecute As SqlCommand = Nothing
        Dim readerResult As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmdToExecute = New SqlCommand
            cmdToExecute.Connection = New SqlConnection(ConnectionString)
            cmdToExecute.CommandType = CommandType.Text
            cmdToExecute.CommandTimeout = CommandTimeout
            cmdToExecute.CommandText = FProcess_RuteDestinationU
            cmdToExecute.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_RuteDestinationU
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Runs its own keyed SELECT on a separate connection before the update, which
                ' replaces Rows and LastExecutionResult. AssignResult below overwrites Rows again,
                ' and the transaction branch makes no such call.
                GetDataByKey(pkKodeRuteDestinasi)
                ' Parameters are added in a different order from their appearance in the SQL.
                ' SqlClient binds by name, so only the index used right after each Add must match.
                cmdToExecute.Parameters.Add("@pkKodeRuteDestinasi", SqlDbType.VarChar)
                cmdToExecute.Parameters(0).Value = pkKodeRuteDestinasi
                cmdToExecute.Parameters.Add("@ppkKodeRuteDestinasi", SqlDbType.VarChar)
                ' The new key goes in as is; it becomes the row's key and also the lookup value
                ' for the trailing SELECT.
                cmdToExecute.Parameters(1).Value = UpdateRow.KodeRuteDestinasi
                cmdToExecute.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                cmdToExecute.Parameters(2).Value = IIf(UpdateRow.KodeJadwalRute Is Nothing, DBNull.Value, UpdateRow.KodeJadwalRute)
                cmdToExecute.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                cmdToExecute.Parameters(3).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                cmdToExecute.Parameters.Add("@pWaktuSampai", SqlDbType.VarChar)
                cmdToExecute.Parameters(4).Value = IIf(UpdateRow.WaktuSampai Is Nothing, DBNull.Value, UpdateRow.WaktuSampai)
                cmdToExecute.Parameters.Add("@pNextDay", SqlDbType.VarChar)
                cmdToExecute.Parameters(5).Value = IIf(UpdateRow.NextDay Is Nothing, DBNull.Value, UpdateRow.NextDay)
                cmdToExecute.Parameters.Add("@pCB", SqlDbType.VarChar)
                cmdToExecute.Parameters(6).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                cmdToExecute.Parameters.Add("@pCO", SqlDbType.DateTime)
                cmdToExecute.Parameters(7).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                cmdToExecute.Parameters.Add("@pMB", SqlDbType.VarChar)
                cmdToExecute.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                cmdToExecute.Parameters.Add("@pMO", SqlDbType.DateTime)
                cmdToExecute.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                readerResult = cmdToExecute.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeRuteDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeRuteDestinasi
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeRuteDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeRuteDestinasi
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.KodeJadwalRute Is Nothing, DBNull.Value, UpdateRow.KodeJadwalRute)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuSampai", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.WaktuSampai Is Nothing, DBNull.Value, UpdateRow.WaktuSampai)
                SqlTransObj.SqlCmd.Parameters.Add("@pNextDay", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.NextDay Is Nothing, DBNull.Value, UpdateRow.NextDay)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                readerResult = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' The trailing SELECT, keyed on the new key, loads the updated row into Rows;
            ' IsHasResult False means no row carries that key after the batch.
            execResult.IsHasResult = AssignResult(readerResult)
            readerResult.Close()
            readerResult = Nothing
            ' Moves the session to the new key, so a second Update without another BeginUpdate
            ' still finds the row after a rename.
            pkKodeRuteDestinasi = UpdateRow.KodeRuteDestinasi
            execResult.Result = RESULTTYPE.SUCCESS
        Catch exc As Exception
            If readerResult IsNot Nothing Then readerResult.Close()
            execResult.MessageException = exc.Message
            execResult.Result = RESULTTYPE.FAILED

        End Try
        If SqlTransObj Is Nothing Then
            cmdToExecute.Connection.Close()
            cmdToExecute.Dispose()
        End If
        LastExecutionResult = execResult
        Return execResult
    End Function

    ''' <summary>
    ''' Applies a raw SET list to the rows matched by a raw filter, e.g. Filter "[KodeJadwalRute] =
    ''' 'J1'" with SetValues "[NextDay] = '1'". Rows gets the pre-update values because the SELECT
    ''' runs first, and Result is SUCCESS whether or not any row matched.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmdToExecute As SqlCommand = Nothing
        Dim readerResult As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmdToExecute = New SqlCommand
            cmdToExecute.Connection = New SqlConnection(ConnectionString)
            cmdToExecute.CommandType = CommandType.Text
            cmdToExecute.CommandTimeout = CommandTimeout
            ' Filter fills {0} in both the SELECT and the UPDATE, and SetValues fills {1}.
            cmdToExecute.CommandText = String.Format(FProcess_RuteDestinationUF, Filter, SetValues)
            cmdToExecute.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_RuteDestinationUF, Filter, SetValues)
        End If
        Try
            If SqlTransObj Is Nothing Then
                readerResult = cmdToExecute.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                readerResult = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            execResult.IsHasResult = AssignResult(readerResult)
            readerResult.Close()
            readerResult = Nothing
            execResult.Result = RESULTTYPE.SUCCESS
        Catch exc As Exception
            If readerResult IsNot Nothing Then readerResult.Close()
            execResult.MessageException = exc.Message
            execResult.Result = RESULTTYPE.FAILED

        End Try
        If SqlTransObj Is Nothing Then
            cmdToExecute.Connection.Close()
            cmdToExecute.Dispose()
        End If
        LastExecutionResult = execResult
        Return execResult
    End Function

#End Region ' Table Adapter Update Method

#Region "Table Adapter BulkInsert Method"
    ''' <summary>
    ''' Rows queued for BulkInsert. The queue is emptied only after a successful write, so after a
    ''' failure the same rows stay queued for another try.
    ''' </summary>
    Public InsertRow As New List(Of Process_RuteDestinationRow)
    ''' <summary>
    ''' Copies InsertRow into the table with SqlBulkCopy, without reading back or touching Rows.
    ''' Here Open sits inside the Try, so errors, including a failed connection, come back as
    ''' FAILED.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim execResult As New ExecutionResult
        Try
            Dim dtToInsert As New DataTable("Process_RuteDestination")
            ' Columns added without a type default to String; SqlBulkCopy converts the values to
            ' the destination column types on write.
            dtToInsert.Columns.Add("KodeRuteDestinasi")
            dtToInsert.Columns.Add("KodeJadwalRute")
            dtToInsert.Columns.Add("KodeDestinasi")
            dtToInsert.Columns.Add("WaktuSampai")
            dtToInsert.Columns.Add("NextDay")
            dtToInsert.Columns.Add("CB")
            dtToInsert.Columns.Add("CO")
            dtToInsert.Columns.Add("MB")
            dtToInsert.Columns.Add("MO")
            For Each rowProcess_RuteDestination In InsertRow
                ' RowArray values fill the columns by position, so their order must match the nine
                ' columns added above.
                dtToInsert.Rows.Add(rowProcess_RuteDestination.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                Using sqlconnBulkInsert As New SqlConnection(ConnectionString)
                    sqlconnBulkInsert.Open()
                    ' Without ColumnMappings, SqlBulkCopy maps by ordinal, so the DataTable's
                    ' column order must also match the destination table's column order.
                    Using sqlbulckInsert As New SqlBulkCopy(sqlconnBulkInsert)
                        sqlbulckInsert.DestinationTableName = "Process_RuteDestination"
                        sqlbulckInsert.WriteToServer(dtToInsert)
                    End Using
                    dtToInsert.Dispose()
                    execResult.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Reuses the transaction's connection and transaction, so the bulk rows commit or
                ' roll back together with the rest of the caller's work.
                Using sqlbulckInsert As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    sqlbulckInsert.DestinationTableName = "Process_RuteDestination"
                    sqlbulckInsert.WriteToServer(dtToInsert)
                End Using
                dtToInsert.Dispose()
                execResult.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only when WriteToServer returned without throwing.
            InsertRow.Clear()
        Catch exc As Exception
            execResult.MessageException = exc.Message
            execResult.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = execResult
        Return execResult
    End Function

#End Region ' Table Adapter BulkInsert Method

#Region "Check Availability"
    ''' <summary>
    ''' Returns True when a row with this key already exists and False when none is found. It goes
    ''' through GetDataByKey, so Rows and LastExecutionResult are replaced as a side effect.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pKodeRuteDestinasi As String) As Boolean
        Try
            ' On a failed query GetDataByKey does not assign IsHasResult, so the answer then comes
            ' from ExecutionResult's initial value; check LastExecutionResult.Result to tell a
            ' failure from a missing key.
            If GetDataByKey(pKodeRuteDestinasi).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch exc As Exception
            ' Throw without an argument rethrows the original exception, so a failure from
            ' Connection.Open inside GetDataByKey reaches the caller with its stack trace intact.
            Throw
        End Try
    End Function
#End Region ' Check Availability

#Region "Records Assign"
    ''' <summary>
    ''' Reads every row of the reader's current result set into new Rows entries in reader order,
    ''' and returns True when at least one was read. NextResult is never called, so any later result
    ''' sets are left for Close.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        ' Cleared first so each call replaces the previous load rather than adding to it.
        Rows.Clear()
        While Dr.Read
            Dim vRowProcess_RuteDestination As New Process_RuteDestinationRow
            ' Columns are read by ordinal, so every SELECT above must keep the order
            ' KodeRuteDestinasi through MO.
            vRowProcess_RuteDestination.KodeRuteDestinasi = Dr(0)
            ' DBNull becomes Nothing, so these fields hold Nothing rather than DBNull.Value;
            ' column 0, the key, gets no such check.
            vRowProcess_RuteDestination.KodeJadwalRute = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            vRowProcess_RuteDestination.KodeDestinasi = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
            vRowProcess_RuteDestination.WaktuSampai = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            vRowProcess_RuteDestination.NextDay = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            vRowProcess_RuteDestination.CB = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
            vRowProcess_RuteDestination.CO = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
            vRowProcess_RuteDestination.MB = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            vRowProcess_RuteDestination.MO = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            Rows.Add(vRowProcess_RuteDestination)
        End While
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region ' Records Assign
End Class
