Imports System.Data.SqlClient

''' <summary>
''' Reads and writes the Process_DailyWork table in one of two modes chosen by the constructor. With
''' a connection string, each call opens, uses and disposes its own connection. With a SqlTrans,
''' each call reuses that object's SqlCmd and leaves it open for the caller. Reading methods fill
''' Rows through AssignResult. Insert, Update, the delete methods and UpdateFilter also select rows
''' in the same batch, so Rows reflects what the call touched.
''' </summary>
Public Class Process_DailyWork
    ''' <summary>
    ''' Used only when no SqlTrans is given; the string constructor sets it.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Applied only on the own-connection path. With the default CloseConnection, closing the
    ''' reader also closes its connection, which is then disposed anyway.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Each method that returns an ExecutionResult stores it here before returning. The one
    ''' exception is the early exit in Update when no key was captured.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' AssignResult clears this list before reading. If ExecuteReader throws first, it still holds
    ''' the rows of the previous call.
    ''' </summary>
    Public Rows As New List(Of Process_DailyWorkRow)
    ''' <summary>
    ''' Working copy for the two-step edit. BeginUpdate loads the stored row into a new instance,
    ''' the caller changes its fields, and Update writes all of them back.
    ''' </summary>
    Public UpdateRow As New Process_DailyWorkRow
    ''' <summary>
    ''' Queue of rows for BulkInsert, which sends them in one bulk copy and clears the list only
    ''' after the copy succeeds.
    ''' </summary>
    Public InsertRow As New List(Of Process_DailyWorkRow)
    ''' <summary>
    ''' Pairs of column name and display name, rebuilt by PrepareNewColName each time the DataTable
    ''' property is read.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' When set, every command runs on this object's SqlCmd, and BulkInsert uses its SqlCon and
    ''' SqlTrn, so the work joins the caller's transaction. This class never disposes it.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Key captured by BeginUpdate. Update targets the stored row with this key and afterwards
    ''' moves it to the row's new key.
    ''' </summary>
    Private pkKodeKerjaHarian As String = Nothing
    ''' <summary>
    ''' Every SELECT text lists the eleven columns in the same order because AssignResult and
    ''' BeginUpdate read them by ordinal 0 to 10. Adding or moving a column means changing every
    ''' text and both readers together.
    ''' </summary>
    Private FProcess_DailyWorkSA As String = "SELECT [KodeKerjaHarian], [TanggalKerja], [KodeMekanik], [KodeBus], [Kilometer], [JamMulai], [JamSelesai], [CB], [CO], [MB], [MO] FROM [Process_DailyWork];"
    ''' <summary>
    ''' {0} takes a complete WHERE condition as raw SQL text, so string values inside it must carry
    ''' their own quotes.
    ''' </summary>
    Private FProcess_DailyWorkSAF As String = "SELECT [KodeKerjaHarian], [TanggalKerja], [KodeMekanik], [KodeBus], [Kilometer], [JamMulai], [JamSelesai], [CB], [CO], [MB], [MO] FROM [Process_DailyWork] WHERE {0};"
    ''' <summary>
    ''' {1} is the row count and {0} the condition. A condition is always required; for example,
    ''' "1=1" takes the first rows with no filter.
    ''' </summary>
    Private FProcess_DailyWorkSAFTOPN As String = "SELECT TOP {1} [KodeKerjaHarian], [TanggalKerja], [KodeMekanik], [KodeBus], [Kilometer], [JamMulai], [JamSelesai], [CB], [CO], [MB], [MO] FROM [Process_DailyWork] WHERE {0};"
    Private FProcess_DailyWorkSK As String = "SELECT [KodeKerjaHarian], [TanggalKerja], [KodeMekanik], [KodeBus], [Kilometer], [JamMulai], [JamSelesai], [CB], [CO], [MB], [MO] FROM [Process_DailyWork] WHERE [KodeKerjaHarian] = @pKodeKerjaHarian;"
    ''' <summary>
    ''' Inserts one row, then selects it back by the same key in the same batch, so Rows holds the
    ''' values as stored.
    ''' </summary>
    Private FProcess_DailyWorkI As String = "INSERT INTO [Process_DailyWork] ([KodeKerjaHarian], [TanggalKerja], [KodeMekanik], [KodeBus], [Kilometer], [JamMulai], [JamSelesai], [CB], [CO], [MB], [MO]) " &
     "VALUES (@pKodeKerjaHarian, @pTanggalKerja, @pKodeMekanik, @pKodeBus, @pKilometer, @pJamMulai, @pJamSelesai, @pCB, @pCO, @pMB, @pMO); " &
      "SELECT [KodeKerjaHarian], [TanggalKerja], [KodeMekanik], [KodeBus], [Kilometer], [JamMulai], [JamSelesai], [CB], [CO], [MB], [MO] FROM [Process_DailyWork] WHERE [KodeKerjaHarian] = @pKodeKerjaHarian;"
    ''' <summary>
    ''' The SELECT runs before the DELETE, so Rows receives the rows as they were just before
    ''' removal. IsHasResult then tells whether the key matched anything.
    ''' </summary>
    Private FProcess_DailyWorkD As String = "SELECT [KodeKerjaHarian], [TanggalKerja], [KodeMekanik], [KodeBus], [Kilometer], [JamMulai], [JamSelesai], [CB], [CO], [MB], [MO] FROM [Process_DailyWork] WHERE [KodeKerjaHarian] = @pKodeKerjaHarian; DELETE FROM [Process_DailyWork] WHERE [KodeKerjaHarian] = @pKodeKerjaHarian;"
    ''' <summary>
    ''' {0} appears in both statements, so the same condition decides which rows are returned and
    ''' which are deleted.
    ''' </summary>
    Private FProcess_DailyWorkDF As String = "SELECT [KodeKerjaHarian], [TanggalKerja], [KodeMekanik], [KodeBus], [Kilometer], [JamMulai], [JamSelesai], [CB], [CO], [MB], [MO] FROM [Process_DailyWork] WHERE {0}; DELETE FROM [Process_DailyWork] WHERE {0};"
    Private FProcess_DailyWorkT As String = "TRUNCATE TABLE [Process_DailyWork];"
    Private FProcess_DailyWorkU As String = "UPDATE [Process_DailyWork] SET [KodeKerjaHarian] = @ppkKodeKerjaHarian, [TanggalKerja] = @pTanggalKerja, [KodeMekanik] = @pKodeMekanik, [KodeBus] = @pKodeBus, [Kilometer] = @pKilometer, [JamMulai] = @pJamMulai, [JamSelesai] = @pJamSelesai, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [KodeKerjaHarian] = @pkKodeKerjaHarian; SELECT [KodeKerjaHarian], [TanggalKerja], [KodeMekanik], [KodeBus], [Kilometer], [JamMulai], [JamSelesai], [CB], [CO], [MB], [MO] FROM [Process_DailyWork] WHERE [KodeKerjaHarian] = @ppkKodeKerjaHarian;"
    ''' <summary>
    ''' {0} is the condition and {1} a raw SET list such as "[KodeBus] = 'B02'". The SELECT runs
    ''' first, so Rows holds the matched rows with their values before the change.
    ''' </summary>
    Private FProcess_DailyWorkUF As String = "SELECT [KodeKerjaHarian], [TanggalKerja], [KodeMekanik], [KodeBus], [Kilometer], [JamMulai], [JamSelesai], [CB], [CO], [MB], [MO] FROM [Process_DailyWork] WHERE {0}; UPDATE [Process_DailyWork] SET {1} WHERE {0};"
    Public ReadOnly Property Row() As Process_DailyWorkRow
        Get
            ' Throws when Rows is empty, because a List has no element 0 then. Check RowCount or
            ' the result type first.
            Return Rows(0)
        End Get
    End Property
    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property
    ''' <summary>
    ''' Copies Rows into a new typed DataTable, then rebuilds the display-name pairs. It returns
    ''' whatever ReplaceColumnName makes of the table with those pairs.
    ''' </summary>
    Public ReadOnly Property Process_DailyWorkDataTable() As DataTable
        Get
            Dim Result As New DataTable("Process_DailyWork")
            Result.Columns.Add("KodeKerjaHarian", GetType(String))
            Result.Columns.Add("TanggalKerja", GetType(DateTime))
            Result.Columns.Add("KodeMekanik", GetType(String))
            Result.Columns.Add("KodeBus", GetType(String))
            Result.Columns.Add("Kilometer", GetType(Decimal))
            Result.Columns.Add("JamMulai", GetType(DateTime))
            Result.Columns.Add("JamSelesai", GetType(DateTime))
            Result.Columns.Add("CB", GetType(String))
            Result.Columns.Add("CO", GetType(DateTime))
            Result.Columns.Add("MB", GetType(String))
            Result.Columns.Add("MO", GetType(DateTime))

            ' Adds one DataRow per entry in Rows, with values in the same order as the columns
            ' added above.
            For Each Row As Process_DailyWorkRow In Rows
                Result.Rows.Add(Row.KodeKerjaHarian, Row.TanggalKerja, Row.KodeMekanik, Row.KodeBus, Row.Kilometer, Row.JamMulai, Row.JamSelesai, Row.CB, Row.CO, Row.MB, Row.MO)
            Next
            ' Must run before ReplaceColumnName, which receives the list this call rebuilds.
            PrepareNewColName()
            Return ReplaceColumnName(Result, SubColNameList)
        End Get
    End Property
    ''' <summary>
    ''' Clears first so repeated reads of the DataTable property do not add duplicate pairs. Each
    ''' pair maps a column name to a spaced label, for example "JamMulai" to "Jam Mulai".
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodeKerjaHarian", "Kode Kerja Harian"))
        SubColNameList.Add(New SubsColName("TanggalKerja", "Tanggal Kerja"))
        SubColNameList.Add(New SubsColName("KodeMekanik", "Kode Mekanik"))
        SubColNameList.Add(New SubsColName("KodeBus", "Kode Bus"))
        SubColNameList.Add(New SubsColName("Kilometer", "Kilometer"))
        SubColNameList.Add(New SubsColName("JamMulai", "Jam Mulai"))
        SubColNameList.Add(New SubsColName("JamSelesai", "Jam Selesai"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub
    ''' <summary>
    ''' Own-connection mode: every call opens a fresh connection from this string.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub
    ''' <summary>
    ''' Transaction mode: ConnectionString stays empty and all calls go through the given SqlTrans.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub
    ''' <summary>
    ''' Reads the whole table into Rows. The result is EMPTY for no rows, SUCCESS otherwise, and
    ''' FAILED with the exception message when the query throws. Every method below repeats the same
    ''' open, execute, assign, close and dispose pattern.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result = New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        ' Connection setup sits outside the Try. A failure to open the connection therefore
        ' reaches the caller as an exception rather than a FAILED result, and LastExecutionResult
        ' is left unchanged.
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            ' The same CommandTimeout value is applied to whichever command runs, on both paths.
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FProcess_DailyWorkSA
            SqlCmd.Connection.Open()
        Else
            ' In transaction mode the text and settings are written onto the shared SqlCmd,
            ' replacing whatever the previous call left there.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DailyWorkSA
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command keeps the parameters of the previous call. Clearing them
                ' stops stale values such as an old @pKodeKerjaHarian from being sent with this
                ' text.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult replaces Rows and returns True when at least one record was read.
            Result.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            ' Decided from Rows after the reader is consumed. For example, zero records gives
            ' EMPTY with IsHasResult False.
            If Me.Rows.Count = 0 Then Result.Result = RESULTTYPE.EMPTY Else Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            ' Closes the reader even on failure, because an open reader would block further
            ' commands on the same connection. Rows may already have been cleared by this point.
            If SqlDr IsNot Nothing Then SqlDr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        ' Only the own-connection path disposes here; the transaction's command and connection
        ' belong to the caller.
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Dispose()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    ''' Reads the rows whose key equals the given value, using the same EMPTY, SUCCESS and FAILED
    ''' rules as GetData. IsKeyAvailable and Update both call it.
    ''' </summary>
    Public Function GetDataByKey(ByVal pKodeKerjaHarian As String) As ExecutionResult
        Dim Result = New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FProcess_DailyWorkSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DailyWorkSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' The key is sent as a VarChar parameter rather than spliced into the text.
                SqlCmd.Parameters.Add("@pKodeKerjaHarian", SqlDbType.VarChar).Value = pKodeKerjaHarian
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKerjaHarian", SqlDbType.VarChar).Value = pKodeKerjaHarian
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            If Me.Rows.Count = 0 Then Result.Result = RESULTTYPE.EMPTY Else Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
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
    ''' Reads rows that match a condition written by the caller. For example, Filter "[KodeBus] =
    ''' 'B01'" produces "SELECT ... FROM [Process_DailyWork] WHERE [KodeBus] = 'B01';".
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Result = New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            ' The full text is fixed before execution, and no parameters are attached on either
            ' path.
            SqlCmd.CommandText = String.Format(FProcess_DailyWorkSAF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DailyWorkSAF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            If Me.Rows.Count = 0 Then Result.Result = RESULTTYPE.EMPTY Else Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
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
    ''' Works like GetDataFilter but limits the result with TOP. Filter "[KodeMekanik] = 'M1'" with
    ''' NumberOfRows 5 gives "SELECT TOP 5 ... WHERE [KodeMekanik] = 'M1';". With no ORDER BY, the
    ''' text does not decide which five rows come back.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim Result = New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FProcess_DailyWorkSAFTOPN, Filter, NumberOfRows)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DailyWorkSAFTOPN, Filter, NumberOfRows)
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            If Me.Rows.Count = 0 Then Result.Result = RESULTTYPE.EMPTY Else Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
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
    ''' Inserts one row from loosely typed arguments, sending DBNull for any argument that is
    ''' Nothing. The result is SUCCESS whenever the batch runs. Check IsHasResult or Rows to see
    ''' whether the read-back found the stored row.
    ''' </summary>
    Public Function Insert(ByVal pKodeKerjaHarian As Object, ByVal pTanggalKerja As Object, ByVal pKodeMekanik As Object, ByVal pKodeBus As Object, ByVal pKilometer As Object, ByVal pJamMulai As Object, ByVal pJamSelesai As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
        Dim Result = New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FProcess_DailyWorkI
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DailyWorkI
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' IIf evaluates both branches, which does no harm here because both are plain
                ' values. The DBNull substitution is what lets a column be written as NULL.
                SqlCmd.Parameters.Add("@pKodeKerjaHarian", SqlDbType.VarChar).Value = IIf(pKodeKerjaHarian Is Nothing, DBNull.Value, pKodeKerjaHarian)
                SqlCmd.Parameters.Add("@pTanggalKerja", SqlDbType.DateTime).Value = IIf(pTanggalKerja Is Nothing, DBNull.Value, pTanggalKerja)
                SqlCmd.Parameters.Add("@pKodeMekanik", SqlDbType.VarChar).Value = IIf(pKodeMekanik Is Nothing, DBNull.Value, pKodeMekanik)
                SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar).Value = IIf(pKodeBus Is Nothing, DBNull.Value, pKodeBus)
                SqlCmd.Parameters.Add("@pKilometer", SqlDbType.Decimal).Value = IIf(pKilometer Is Nothing, DBNull.Value, pKilometer)
                SqlCmd.Parameters.Add("@pJamMulai", SqlDbType.DateTime).Value = IIf(pJamMulai Is Nothing, DBNull.Value, pJamMulai)
                SqlCmd.Parameters.Add("@pJamSelesai", SqlDbType.DateTime).Value = IIf(pJamSelesai Is Nothing, DBNull.Value, pJamSelesai)
                SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                ' ExecuteReader is used because the batch ends with a SELECT whose row feeds
                ' AssignResult.
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKerjaHarian", SqlDbType.VarChar).Value = IIf(pKodeKerjaHarian Is Nothing, DBNull.Value, pKodeKerjaHarian)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalKerja", SqlDbType.DateTime).Value = IIf(pTanggalKerja Is Nothing, DBNull.Value, pTanggalKerja)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeMekanik", SqlDbType.VarChar).Value = IIf(pKodeMekanik Is Nothing, DBNull.Value, pKodeMekanik)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar).Value = IIf(pKodeBus Is Nothing, DBNull.Value, pKodeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pKilometer", SqlDbType.Decimal).Value = IIf(pKilometer Is Nothing, DBNull.Value, pKilometer)
                SqlTransObj.SqlCmd.Parameters.Add("@pJamMulai", SqlDbType.DateTime).Value = IIf(pJamMulai Is Nothing, DBNull.Value, pJamMulai)
                SqlTransObj.SqlCmd.Parameters.Add("@pJamSelesai", SqlDbType.DateTime).Value = IIf(pJamSelesai Is Nothing, DBNull.Value, pJamSelesai)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            ' Insert never reports EMPTY; whether a row came back is left to IsHasResult.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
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
    ''' Deletes by key and leaves the deleted rows in Rows. The result is SUCCESS whether or not
    ''' anything matched; IsHasResult is True only when a row existed.
    ''' </summary>
    Public Function DeleteByKey(ByVal pKodeKerjaHarian As String) As ExecutionResult
        Dim Result = New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FProcess_DailyWorkD
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DailyWorkD
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pKodeKerjaHarian", SqlDbType.VarChar).Value = pKodeKerjaHarian
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKerjaHarian", SqlDbType.VarChar).Value = pKodeKerjaHarian
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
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
    ''' Deletes every row matching a condition written by the caller and returns those rows in Rows.
    ''' Filter "[KodeBus] = 'B01'" selects and then deletes exactly those rows in one batch, while
    ''' an always-true condition removes every row.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Result = New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FProcess_DailyWorkDF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DailyWorkDF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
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
    ''' Empties the table. The statement returns no result set, so AssignResult clears Rows and
    ''' IsHasResult is False even on SUCCESS.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Result = New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FProcess_DailyWorkT
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DailyWorkT
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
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
    ''' First half of the edit: stores the key, then loads the matching row into a fresh UpdateRow
    ''' and empties Rows. The result is EMPTY when no row has that key and SUCCESS when one was
    ''' read. IsHasResult is not set here.
    ''' </summary>
    Public Function BeginUpdate(ByVal pKodeKerjaHarian As String) As ExecutionResult
        ' Stored before the query runs, so Update still sees this key even if the read fails or
        ' finds nothing.
        pkKodeKerjaHarian = pKodeKerjaHarian
        Dim Result = New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FProcess_DailyWorkSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DailyWorkSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pKodeKerjaHarian", SqlDbType.VarChar).Value = pKodeKerjaHarian
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKerjaHarian", SqlDbType.VarChar).Value = pKodeKerjaHarian
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows is cleared here and not refilled, so UpdateRow alone carries the loaded values.
            Rows.Clear()
            UpdateRow = New Process_DailyWorkRow
            Result.Result = RESULTTYPE.EMPTY
            ' If several rows matched, each one overwrites UpdateRow in turn and the last one
            ' wins.
            Do While SqlDr.Read()
                ' The key column is read without a DBNull check, so a NULL key makes the
                ' conversion throw and the call ends as FAILED.
                UpdateRow.KodeKerjaHarian = SqlDr(0) 'KodeKerjaHarian
                UpdateRow.TanggalKerja = IIf(SqlDr.IsDBNull(1), Nothing, SqlDr(1)) 'TanggalKerja
                UpdateRow.KodeMekanik = IIf(SqlDr.IsDBNull(2), Nothing, SqlDr(2)) 'KodeMekanik
                UpdateRow.KodeBus = IIf(SqlDr.IsDBNull(3), Nothing, SqlDr(3)) 'KodeBus
                If SqlDr.IsDBNull(4) Then
                    UpdateRow.Kilometer = Nothing
                Else
                    ' Kilometer is converted with CDbl before being stored, the same way
                    ' AssignResult handles it.
                    UpdateRow.Kilometer = CDbl(SqlDr(4))
                End If
                UpdateRow.JamMulai = IIf(SqlDr.IsDBNull(5), Nothing, SqlDr(5)) 'JamMulai
                UpdateRow.JamSelesai = IIf(SqlDr.IsDBNull(6), Nothing, SqlDr(6)) 'JamSelesai
                UpdateRow.CB = IIf(SqlDr.IsDBNull(7), Nothing, SqlDr(7)) 'CB
                UpdateRow.CO = IIf(SqlDr.IsDBNull(8), Nothing, SqlDr(8)) 'CO
                UpdateRow.MB = IIf(SqlDr.IsDBNull(9), Nothing, SqlDr(9)) 'MB
                UpdateRow.MO = IIf(SqlDr.IsDBNull(10), Nothing, SqlDr(10)) 'MO
                Result.Result = RESULTTYPE.SUCCESS
            Loop
            SqlDr.Close()
            SqlDr = Nothing
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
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
    ''' Second half of the edit: writes every field of UpdateRow over the row captured by
    ''' BeginUpdate and reads it back into Rows. The result is SUCCESS whenever the batch runs, even
    ''' if no row matched the old key.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' In Visual Basic, a String compared with = Nothing is also equal when it is empty. A
        ' missing or empty key therefore returns a new ExecutionResult without touching the
        ' database or LastExecutionResult.
        If pkKodeKerjaHarian = Nothing Then Return New ExecutionResult
        Dim Result = New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FProcess_DailyWorkU
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DailyWorkU
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Runs only in own-connection mode, on a separate connection. It refreshes Rows
                ' and LastExecutionResult from the stored row, and both are replaced further down
                ' by this method's read-back and result.
                GetDataByKey(pkKodeKerjaHarian)
                ' Original key for the WHERE clause. Example: BeginUpdate("A1"), then set
                ' UpdateRow.KodeKerjaHarian to "A2" and call Update. Row "A1" is rewritten with
                ' key "A2", "A2" is read back, and the captured key becomes "A2".
                SqlCmd.Parameters.Add("@pkKodeKerjaHarian", SqlDbType.VarChar).Value = pkKodeKerjaHarian
                SqlCmd.Parameters.Add("@ppkKodeKerjaHarian", SqlDbType.VarChar).Value = UpdateRow.KodeKerjaHarian
                SqlCmd.Parameters.Add("@pTanggalKerja", SqlDbType.DateTime).Value = IIf(UpdateRow.TanggalKerja Is Nothing, DBNull.Value, UpdateRow.TanggalKerja)
                SqlCmd.Parameters.Add("@pKodeMekanik", SqlDbType.VarChar).Value = IIf(UpdateRow.KodeMekanik Is Nothing, DBNull.Value, UpdateRow.KodeMekanik)
                SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar).Value = IIf(UpdateRow.KodeBus Is Nothing, DBNull.Value, UpdateRow.KodeBus)
                SqlCmd.Parameters.Add("@pKilometer", SqlDbType.Decimal).Value = IIf(UpdateRow.Kilometer Is Nothing, DBNull.Value, UpdateRow.Kilometer)
                SqlCmd.Parameters.Add("@pJamMulai", SqlDbType.DateTime).Value = IIf(UpdateRow.JamMulai Is Nothing, DBNull.Value, UpdateRow.JamMulai)
                SqlCmd.Parameters.Add("@pJamSelesai", SqlDbType.DateTime).Value = IIf(UpdateRow.JamSelesai Is Nothing, DBNull.Value, UpdateRow.JamSelesai)
                SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                ' UPDATE produces no result set, so the reader starts at the following SELECT,
                ' which AssignResult consumes.
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeKerjaHarian", SqlDbType.VarChar).Value = pkKodeKerjaHarian
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeKerjaHarian", SqlDbType.VarChar).Value = UpdateRow.KodeKerjaHarian
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalKerja", SqlDbType.DateTime).Value = IIf(UpdateRow.TanggalKerja Is Nothing, DBNull.Value, UpdateRow.TanggalKerja)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeMekanik", SqlDbType.VarChar).Value = IIf(UpdateRow.KodeMekanik Is Nothing, DBNull.Value, UpdateRow.KodeMekanik)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar).Value = IIf(UpdateRow.KodeBus Is Nothing, DBNull.Value, UpdateRow.KodeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pKilometer", SqlDbType.Decimal).Value = IIf(UpdateRow.Kilometer Is Nothing, DBNull.Value, UpdateRow.Kilometer)
                SqlTransObj.SqlCmd.Parameters.Add("@pJamMulai", SqlDbType.DateTime).Value = IIf(UpdateRow.JamMulai Is Nothing, DBNull.Value, UpdateRow.JamMulai)
                SqlTransObj.SqlCmd.Parameters.Add("@pJamSelesai", SqlDbType.DateTime).Value = IIf(UpdateRow.JamSelesai Is Nothing, DBNull.Value, UpdateRow.JamSelesai)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            ' Keeps later Update calls aimed at the row's current key after a key change.
            pkKodeKerjaHarian = UpdateRow.KodeKerjaHarian
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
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
    ''' Applies a SET list written by the caller to every row matching the condition. Filter
    ''' "[KodeMekanik] = 'M1'" with SetValues "[KodeBus] = 'B02'" gives "SELECT ... WHERE
    ''' [KodeMekanik] = 'M1'; UPDATE [Process_DailyWork] SET [KodeBus] = 'B02' WHERE [KodeMekanik] =
    ''' 'M1';".
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Result = New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FProcess_DailyWorkUF, Filter, SetValues)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DailyWorkUF, Filter, SetValues)
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows receives the rows from the first statement, so they show the values before the
            ' SET was applied.
            Result.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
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
    ''' Sends every row queued in InsertRow to the table in one SqlBulkCopy operation. Unlike the
    ''' other writers it reads nothing back, so Rows is left unchanged.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result = New ExecutionResult
        Try
            ' Columns added without a type default to String. The bulk copy is left to convert the
            ' values to the destination column types.
            Dim TempTable As New DataTable("Process_DailyWork")
            TempTable.Columns.Add("KodeKerjaHarian")
            TempTable.Columns.Add("TanggalKerja")
            TempTable.Columns.Add("KodeMekanik")
            TempTable.Columns.Add("KodeBus")
            TempTable.Columns.Add("Kilometer")
            TempTable.Columns.Add("JamMulai")
            TempTable.Columns.Add("JamSelesai")
            TempTable.Columns.Add("CB")
            TempTable.Columns.Add("CO")
            TempTable.Columns.Add("MB")
            TempTable.Columns.Add("MO")
            ' With no column mappings, SqlBulkCopy matches source and destination columns by
            ' position. RowArray and the destination table must therefore both follow this column
            ' order.
            For Each Row As Process_DailyWorkRow In InsertRow
                TempTable.Rows.Add(Row.RowArray)
            Next
            ' The connection is opened inside Using blocks, so it is released even when the copy
            ' throws.
            If SqlTransObj Is Nothing Then
                Using SqlCon As New SqlConnection(ConnectionString)
                    SqlCon.Open()
                    Using sqlBulk As New SqlBulkCopy(SqlCon)
                        sqlBulk.DestinationTableName = "Process_DailyWork"
                        sqlBulk.WriteToServer(TempTable)
                    End Using
                    TempTable.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Passing the transaction's connection and SqlTrn makes the copied rows commit or
                ' roll back together with the caller's transaction.
                Using sqlBulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    sqlBulk.DestinationTableName = "Process_DailyWork"
                    sqlBulk.WriteToServer(TempTable)
                End Using
                TempTable.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only after a successful copy. On failure the queue is kept, so the caller
            ' can inspect it or send it again.
            InsertRow.Clear()
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    ''' Returns True when GetDataByKey reads at least one row with the key. As a side effect it
    ''' overwrites Rows and LastExecutionResult, and a failure to open the connection is rethrown to
    ''' the caller.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pKodeKerjaHarian As String) As Boolean
        Try
            Dim Result = GetDataByKey(pKodeKerjaHarian)
            If Result.IsHasResult Then Return True Else Return False
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Maps reader records to rows for every method that reads. It clears Rows, builds one row per
    ''' record by ordinal with DBNull turned into Nothing, and returns True when at least one row
    ''' was added.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        Rows.Clear()
        Do While Dr.Read()
            Dim Row As New Process_DailyWorkRow
            ' Ordinal 0 must be the key column; the SELECT texts above fix this order.
            Row.KodeKerjaHarian = Dr(0) 'KodeKerjaHarian
            Row.TanggalKerja = IIf(Dr.IsDBNull(1), Nothing, Dr(1)) 'TanggalKerja
            Row.KodeMekanik = IIf(Dr.IsDBNull(2), Nothing, Dr(2)) 'KodeMekanik
            Row.KodeBus = IIf(Dr.IsDBNull(3), Nothing, Dr(3)) 'KodeBus
            If Dr.IsDBNull(4) Then
                Row.Kilometer = Nothing
            Else
                ' Kilometer arrives as a SQL decimal and is stored through CDbl, matching
                ' BeginUpdate.
                Row.Kilometer = CDbl(Dr(4))
            End If
            Row.JamMulai = IIf(Dr.IsDBNull(5), Nothing, Dr(5)) 'JamMulai
            Row.JamSelesai = IIf(Dr.IsDBNull(6), Nothing, Dr(6)) 'JamSelesai
            Row.CB = IIf(Dr.IsDBNull(7), Nothing, Dr(7)) 'CB
            Row.CO = IIf(Dr.IsDBNull(8), Nothing, Dr(8)) 'CO
            Row.MB = IIf(Dr.IsDBNull(9), Nothing, Dr(9)) 'MB
            Row.MO = IIf(Dr.IsDBNull(10), Nothing, Dr(10)) 'MO
            Rows.Add(Row)
        Loop
        ' For example, a key lookup that matches one record gives Rows.Count 1 and returns True.
        ' No records gives False and an empty Rows.
        If Rows.Count > 0 Then Return True Else Return False
    End Function
End Class
