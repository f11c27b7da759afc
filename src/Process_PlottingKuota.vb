Imports System.Data.SqlClient

''' <summary>
''' Table gateway for the Process_PlottingKuota table. Each SQL method builds a command, fills the
''' shared Rows list through AssignResult, sets a Result of SUCCESS, EMPTY or FAILED, and stores it
''' in LastExecutionResult before returning it. The constructor chooses one of two modes for every
''' method: with a connection string, each call opens and closes its own connection; with an
''' SqlTrans, calls reuse that object's command and leave the connection and transaction to the
''' caller. Key-based updates need BeginUpdate, then edits to UpdateRow, then Update; bulk rows are
''' staged in InsertRow and sent by BulkInsert.
''' </summary>
Public Class Process_PlottingKuota
    ''' <summary>
    ''' Used only in standalone mode. The SqlTrans constructor leaves it empty, and it is read only
    ''' when SqlTransObj is Nothing.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader in standalone mode, so closing the reader also closes the connection
    ''' and the later explicit Connection.Close finds it already closed. Transaction mode does not
    ''' use it, because that connection must stay open for the caller.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = Data.CommandBehavior.CloseConnection
    ''' <summary>
    ''' Replaced at the end of each data method, including when an exception is caught in the Try.
    ''' An exception from opening the connection skips this, and Update's early return leaves it
    ''' unchanged.
    ''' </summary>
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    ''' <summary>
    ''' Result set of the latest read. AssignResult clears and refills it, so each call replaces the
    ''' list rather than appending to it; BeginUpdate clears it without refilling.
    ''' </summary>
    Public Rows As List(Of Process_PlottingKuotaRow) = New List(Of Process_PlottingKuotaRow)
    ''' <summary>
    ''' Working copy for a key-based update. BeginUpdate replaces it with the stored row, the caller
    ''' edits its fields, and Update sends every field back, including a changed key.
    ''' </summary>
    Public UpdateRow As Process_PlottingKuotaRow = New Process_PlottingKuotaRow
    ''' <summary>
    ''' Rows staged for BulkInsert, which clears the list only after a successful copy; after a
    ''' failure the rows stay here for another attempt.
    ''' </summary>
    Public InsertRow As List(Of Process_PlottingKuotaRow) = New List(Of Process_PlottingKuotaRow)

    ''' <summary>
    ''' First row of Rows. When Rows is empty, List indexing throws ArgumentOutOfRangeException, so
    ''' check RowCount or the Result first.
    ''' </summary>
    Public ReadOnly Property Row As Process_PlottingKuotaRow
        Get
            Return Rows(0)
        End Get
    End Property

    Public ReadOnly Property RowCount As Int32
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh typed table from the current Rows on every read, with ten columns in the same
    ''' order as the SELECT statements, then hands it and the rename list to
    ''' Common.ReplaceColumnName and returns what that gives back. An empty Rows gives a table with
    ''' columns and no rows.
    ''' </summary>
    Public ReadOnly Property Process_PlottingKuotaDataTable As DataTable
        Get
            Dim DT As DataTable = New DataTable("Process_PlottingKuota")
            DT.Columns.Add("KodePlottingKuota", GetType(String))
            DT.Columns.Add("KodeAgen", GetType(String))
            DT.Columns.Add("KodeJadwal", GetType(String))
            DT.Columns.Add("TanggalMulai", GetType(DateTime))
            DT.Columns.Add("TanggalBerakhir", GetType(DateTime))
            DT.Columns.Add("JumlahTiketMax", GetType(Int32))
            DT.Columns.Add("CB", GetType(String))
            DT.Columns.Add("CO", GetType(DateTime))
            DT.Columns.Add("MB", GetType(String))
            DT.Columns.Add("MO", GetType(DateTime))
            ' Values are added by position, so the argument order must match the Columns.Add order
            ' above.
            For Each Row As Process_PlottingKuotaRow In Rows
                DT.Rows.Add(Row.KodePlottingKuota, Row.KodeAgen, Row.KodeJadwal, Row.TanggalMulai, Row.TanggalBerakhir, Row.JumlahTiketMax, Row.CB, Row.CO, Row.MB, Row.MO)
            Next
            ' The rename list is rebuilt before each call; PrepareNewColName clears it first, so
            ' reading the property repeatedly does not pile up duplicate pairs.
            PrepareNewColName()
            Return Common.ReplaceColumnName(DT, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Pairs of stored column name and display caption, filled only by PrepareNewColName.
    ''' </summary>
    Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)
    ''' <summary>
    ''' Each pair maps a column name to a spaced caption, for example "JumlahTiketMax" to "Jumlah
    ''' Tiket Max"; the two-letter columns simply get a space between their letters.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodePlottingKuota", "Kode Plotting Kuota"))
        SubColNameList.Add(New SubsColName("KodeAgen", "Kode Agen"))
        SubColNameList.Add(New SubsColName("KodeJadwal", "Kode Jadwal"))
        SubColNameList.Add(New SubsColName("TanggalMulai", "Tanggal Mulai"))
        SubColNameList.Add(New SubsColName("TanggalBerakhir", "Tanggal Berakhir"))
        SubColNameList.Add(New SubsColName("JumlahTiketMax", "Jumlah Tiket Max"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))

    End Sub

    ''' <summary>
    ''' Standalone mode: SqlTransObj stays Nothing, so every method opens its own connection from
    ''' this string.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' When set, every method reuses its SqlCmd, SqlCon and SqlTrn instead of opening a connection,
    ''' so all calls run inside the same transaction.
    ''' </summary>
    Dim SqlTransObj As SqlTrans
    ''' <summary>
    ''' Transaction mode: the object is only stored. This class never commits, rolls back or closes
    ''' it.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Whole-table select. Its column order is the ordinal order AssignResult reads with Dr(0) to
    ''' Dr(9), and every SELECT in this class keeps the same order.
    ''' </summary>
    Private FProcess_PlottingKuotaSA As String = "SELECT [KodePlottingKuota], [KodeAgen], [KodeJadwal], [TanggalMulai], [TanggalBerakhir], [JumlahTiketMax], [CB], [CO], [MB], [MO] FROM [Process_PlottingKuota];"
    ''' <summary>
    ''' Loads every row into Rows. Result is EMPTY for zero rows, SUCCESS otherwise, and FAILED with
    ''' the message on an exception; IsHasResult mirrors whether any row was read.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_PlottingKuotaSA
            ' Open sits outside the Try, so a failure to connect reaches the caller as an
            ' exception and LastExecutionResult keeps its previous value.
            Cmd.Connection.Open()
        Else
            ' In transaction mode the shared command is reconfigured on every call, because the
            ' previous method may have left different text and settings on it.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_PlottingKuotaSA
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clears parameters the shared command kept from an earlier call. This statement
                ' takes none, and leftover ones would otherwise still be attached.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult replaces Rows before the reader is closed; Rows.Count then decides
            ' between EMPTY and SUCCESS.
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' In standalone mode, closing the reader here also releases the connection because of
            ' CloseConnection. In transaction mode it frees the shared connection, which cannot
            ' run another command while a reader is open on it.
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        ' Only the connection and command this method created are closed and disposed; in
        ' transaction mode the shared ones stay open for the caller.
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Key lookup, also reused by BeginUpdate. The key is sent as a VarChar parameter rather than
    ''' being placed in the statement text.
    ''' </summary>
    Private FProcess_PlottingKuotaSK As String = "SELECT [KodePlottingKuota], [KodeAgen], [KodeJadwal], [TanggalMulai], [TanggalBerakhir], [JumlahTiketMax], [CB], [CO], [MB], [MO] FROM [Process_PlottingKuota] WHERE [KodePlottingKuota] = @pKodePlottingKuota;"
    ''' <summary>
    ''' Same flow and results as GetData, limited to rows whose key equals the argument. Normally
    ''' that is zero or one row, but Rows takes whatever the server returns.
    ''' </summary>
    Public Function GetDataByKey(ByVal pKodePlottingKuota As String) As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_PlottingKuotaSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_PlottingKuotaSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Index 0 is the parameter just added. The new command starts with an empty
                ' collection, so no Clear is needed on this path.
                Cmd.Parameters.Add("@pKodePlottingKuota", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodePlottingKuota
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePlottingKuota", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodePlottingKuota
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' {0} is replaced by the caller's text as a complete predicate, with no parameters. For
    ''' example, the filter "KodeAgen = 'A01'" yields "... WHERE KodeAgen = 'A01';".
    ''' </summary>
    Private FProcess_PlottingKuotaSAF As String = "SELECT [KodePlottingKuota], [KodeAgen], [KodeJadwal], [TanggalMulai], [TanggalBerakhir], [JumlahTiketMax], [CB], [CO], [MB], [MO] FROM [Process_PlottingKuota] WHERE {0};"
    ''' <summary>
    ''' Results are as in GetData. A filter that makes invalid SQL fails in ExecuteReader and ends
    ''' as FAILED with the server's message.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FProcess_PlottingKuotaSAF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_PlottingKuotaSAF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Removes leftover parameters from earlier calls on the shared command; the filter
                ' text carries its own values.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' {0} takes the filter and {1} the row count. The filter "JumlahTiketMax &gt; 0" with 5 gives
    ''' "SELECT TOP 5 ... WHERE JumlahTiketMax &gt; 0;". There is no ORDER BY, so the server decides
    ''' which rows form the top N.
    ''' </summary>
    Private FProcess_PlottingKuotaSAFTOPN As String = "SELECT TOP {1} [KodePlottingKuota], [KodeAgen], [KodeJadwal], [TanggalMulai], [TanggalBerakhir], [JumlahTiketMax], [CB], [CO], [MB], [MO] FROM [Process_PlottingKuota] WHERE {0};"
    ''' <summary>
    ''' String.Format writes the count into the statement as text. A negative count is rejected by
    ''' the server, which gives FAILED.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Int32) As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FProcess_PlottingKuotaSAFTOPN, Filter, NumberOfRows)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_PlottingKuotaSAFTOPN, Filter, NumberOfRows)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Inserts one row and reads it back in the same batch. The INSERT returns no result set, so
    ''' the reader opens on the SELECT and Rows ends up holding the row as stored.
    ''' </summary>
    Private FProcess_PlottingKuotaI As String = "INSERT INTO [Process_PlottingKuota] ([KodePlottingKuota], [KodeAgen], [KodeJadwal], [TanggalMulai], [TanggalBerakhir], [JumlahTiketMax], [CB], [CO], [MB], [MO]) VALUES (@pKodePlottingKuota, @pKodeAgen, @pKodeJadwal, @pTanggalMulai, @pTanggalBerakhir, @pJumlahTiketMax, @pCB, @pCO, @pMB, @pMO); SELECT [KodePlottingKuota], [KodeAgen], [KodeJadwal], [TanggalMulai], [TanggalBerakhir], [JumlahTiketMax], [CB], [CO], [MB], [MO] FROM [Process_PlottingKuota] WHERE [KodePlottingKuota] = @pKodePlottingKuota;"
    ''' <summary>
    ''' Every argument is Object, so a caller can pass Nothing for SQL NULL. Result is SUCCESS
    ''' whenever no exception occurs, and IsHasResult shows whether the read-back found the row. A
    ''' constraint violation, or a value that cannot convert to its parameter type, raises in
    ''' ExecuteReader and gives FAILED.
    ''' </summary>
    Public Function Insert(ByVal pKodePlottingKuota As Object, ByVal pKodeAgen As Object, ByVal pKodeJadwal As Object, ByVal pTanggalMulai As Object, ByVal pTanggalBerakhir As Object, ByVal pJumlahTiketMax As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_PlottingKuotaI
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_PlottingKuotaI
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Each value is set by index right after its Add, so the add order must stay in
                ' step with indices 0 to 9; the names match the placeholders in the statement.
                Cmd.Parameters.Add("@pKodePlottingKuota", SqlDbType.VarChar)
                ' Nothing maps to DBNull.Value, which sends NULL. Any other object is passed
                ' through and converted to the declared SqlDbType when the command runs.
                Cmd.Parameters(0).Value = IIf(pKodePlottingKuota Is Nothing, DBNull.Value, pKodePlottingKuota)
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                Cmd.Parameters.Add("@pKodeJadwal", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(pKodeJadwal Is Nothing, DBNull.Value, pKodeJadwal)
                Cmd.Parameters.Add("@pTanggalMulai", SqlDbType.DateTime)
                Cmd.Parameters(3).Value = IIf(pTanggalMulai Is Nothing, DBNull.Value, pTanggalMulai)
                Cmd.Parameters.Add("@pTanggalBerakhir", SqlDbType.DateTime)
                Cmd.Parameters(4).Value = IIf(pTanggalBerakhir Is Nothing, DBNull.Value, pTanggalBerakhir)
                Cmd.Parameters.Add("@pJumlahTiketMax", SqlDbType.Int)
                Cmd.Parameters(5).Value = IIf(pJumlahTiketMax Is Nothing, DBNull.Value, pJumlahTiketMax)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(7).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(9).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The same ten parameters go on the shared command, after clearing whatever the
                ' previous call left there.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePlottingKuota", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodePlottingKuota Is Nothing, DBNull.Value, pKodePlottingKuota)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeJadwal", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodeJadwal Is Nothing, DBNull.Value, pKodeJadwal)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalMulai", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pTanggalMulai Is Nothing, DBNull.Value, pTanggalMulai)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalBerakhir", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pTanggalBerakhir Is Nothing, DBNull.Value, pTanggalBerakhir)
                SqlTransObj.SqlCmd.Parameters.Add("@pJumlahTiketMax", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pJumlahTiketMax Is Nothing, DBNull.Value, pJumlahTiketMax)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' Insert has no EMPTY case: a batch that completes is SUCCESS even if the read-back
            ' returned nothing.
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Selects the matching rows before deleting them, so Rows holds the removed rows as they were.
    ''' The DELETE follows the first result set; Dr.Close drains the remaining results, which is why
    ''' Close stays inside the Try.
    ''' </summary>
    Private FProcess_PlottingKuotaD As String = "SELECT [KodePlottingKuota], [KodeAgen], [KodeJadwal], [TanggalMulai], [TanggalBerakhir], [JumlahTiketMax], [CB], [CO], [MB], [MO] FROM [Process_PlottingKuota] WHERE [KodePlottingKuota] = @pKodePlottingKuota; DELETE FROM [Process_PlottingKuota] WHERE [KodePlottingKuota] = @pKodePlottingKuota;"
    ''' <summary>
    ''' Result is SUCCESS even when no row matched; IsHasResult tells whether anything was there to
    ''' delete. For example, a key "P1" stored once gives IsHasResult True, one entry in Rows, and
    ''' the row removed.
    ''' </summary>
    Public Function DeleteByKey(ByVal pKodePlottingKuota As String) As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_PlottingKuotaD
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_PlottingKuotaD
        End If
        Try
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pKodePlottingKuota", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodePlottingKuota
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePlottingKuota", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodePlottingKuota
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Uses the same select-then-delete pattern with the caller's predicate in both {0} places, so
    ''' the selected and deleted sets share identical conditions within one batch.
    ''' </summary>
    Private FProcess_PlottingKuotaDF As String = "SELECT [KodePlottingKuota], [KodeAgen], [KodeJadwal], [TanggalMulai], [TanggalBerakhir], [JumlahTiketMax], [CB], [CO], [MB], [MO] FROM [Process_PlottingKuota] WHERE {0}; DELETE FROM [Process_PlottingKuota] WHERE {0};"
    ''' <summary>
    ''' Rows lists the rows matched before deletion. Result is SUCCESS even when nothing matched.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FProcess_PlottingKuotaDF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_PlottingKuotaDF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' TRUNCATE removes every row and returns no result set.
    ''' </summary>
    Private FProcess_PlottingKuotaT As String = "TRUNCATE TABLE [Process_PlottingKuota];"
    ''' <summary>
    ''' AssignResult finds no rows here, so Rows ends empty and IsHasResult is False even on
    ''' success. Result is SUCCESS unless the server refuses the statement, in which case it is
    ''' FAILED.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_PlottingKuotaT
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_PlottingKuotaT
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Key of the row that BeginUpdate loaded. Update uses it in its WHERE clause and afterwards
    ''' moves it to the new key; Nothing means BeginUpdate has not run.
    ''' </summary>
    Dim pkKodePlottingKuota As String = Nothing
    ''' <summary>
    ''' Stores the key first, so it is set even when no row is found; Update then has a key but an
    ''' UpdateRow holding only defaults. Result is SUCCESS when a row was read, EMPTY when none was,
    ''' and FAILED on error; IsHasResult is not set here.
    ''' </summary>
    Public Function BeginUpdate(ByVal pKodePlottingKuota As String) As ExecutionResult
        pkKodePlottingKuota = pKodePlottingKuota
        Dim ExecResult As ExecutionResult = New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_PlottingKuotaSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_PlottingKuotaSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pKodePlottingKuota", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodePlottingKuota
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePlottingKuota", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodePlottingKuota
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows is cleared but not refilled, because the loaded row goes into UpdateRow only.
            ' The fresh UpdateRow drops any edits left from an earlier BeginUpdate.
            Rows.Clear()
            UpdateRow = New Process_PlottingKuotaRow
            ExecResult.Result = RESULTTYPE.EMPTY
            ' Each read overwrites UpdateRow, so if more than one row matched, the last one read
            ' is kept.
            While Dr.Read()
                ' The key column is assigned without a DBNull check, unlike the other columns.
                UpdateRow.KodePlottingKuota = Dr(0)
                ' IIf evaluates both arguments, so Dr(1) is always read. For a NULL column that
                ' yields DBNull.Value, which IIf discards in favour of Nothing.
                UpdateRow.KodeAgen = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
                UpdateRow.KodeJadwal = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
                UpdateRow.TanggalMulai = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
                UpdateRow.TanggalBerakhir = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
                ' A NULL ticket maximum becomes 0 rather than Nothing, so after a round trip
                ' through Update the column holds 0 instead of NULL.
                If Dr.IsDBNull(5) Then
                    UpdateRow.JumlahTiketMax = 0
                Else
                    UpdateRow.JumlahTiketMax = Dr(5)
                End If
                UpdateRow.CB = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
                UpdateRow.CO = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
                UpdateRow.MB = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
                UpdateRow.MO = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
                ExecResult.Result = RESULTTYPE.SUCCESS
            End While

            Dr.Close()
            Dr = Nothing
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    Private FProcess_PlottingKuotaU As String = "UPDATE [Process_PlottingKuota] SET [KodePlottingKuota] = @ppkKodePlottingKuota, [KodeAgen] = @pKodeAgen, [KodeJadwal] = @pKodeJadwal, [TanggalMulai] = @pTanggalMulai, [TanggalBerakhir] = @pTanggalBerakhir, [JumlahTiketMax] = @pJumlahTiketMax, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [KodePlottingKuota] = @pkKodePlottingKuota; SELECT [KodePlottingKuota], [KodeAgen], [KodeJadwal], [TanggalMulai], [TanggalBerakhir], [JumlahTiketMax], [CB], [CO], [MB], [MO] FROM [Process_PlottingKuota] WHERE [KodePlottingKuota] = @ppkKodePlottingKuota;"
    ''' <summary>
    ''' Writes all ten columns from UpdateRow, not only the edited ones. Without a prior BeginUpdate
    ''' it returns a new ExecutionResult at once, runs no SQL and leaves LastExecutionResult as it
    ''' was.
    ''' </summary>
    Public Function Update() As ExecutionResult
        If pkKodePlottingKuota = Nothing Then
            Return New ExecutionResult
        End If
        Dim ExecResult As ExecutionResult = New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_PlottingKuotaU
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_PlottingKuotaU
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' In standalone mode this runs a separate lookup on its own connection, refilling
                ' Rows and LastExecutionResult before the update. Both are replaced again below by
                ' the update's own read-back and result.
                GetDataByKey(pkKodePlottingKuota)
                ' Here the old key is index 0 and the new key index 1. The other nine columns
                ' follow in statement order at indices 2 to 10, one place later than in Insert.
                Cmd.Parameters.Add("@pkKodePlottingKuota", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pkKodePlottingKuota
                Cmd.Parameters.Add("@ppkKodePlottingKuota", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = UpdateRow.KodePlottingKuota
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                Cmd.Parameters.Add("@pKodeJadwal", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(UpdateRow.KodeJadwal Is Nothing, DBNull.Value, UpdateRow.KodeJadwal)
                Cmd.Parameters.Add("@pTanggalMulai", SqlDbType.DateTime)
                Cmd.Parameters(4).Value = IIf(UpdateRow.TanggalMulai Is Nothing, DBNull.Value, UpdateRow.TanggalMulai)
                Cmd.Parameters.Add("@pTanggalBerakhir", SqlDbType.DateTime)
                Cmd.Parameters(5).Value = IIf(UpdateRow.TanggalBerakhir Is Nothing, DBNull.Value, UpdateRow.TanggalBerakhir)
                Cmd.Parameters.Add("@pJumlahTiketMax", SqlDbType.Int)
                Cmd.Parameters(6).Value = IIf(UpdateRow.JumlahTiketMax Is Nothing, DBNull.Value, UpdateRow.JumlahTiketMax)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(8).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(10).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodePlottingKuota", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodePlottingKuota
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodePlottingKuota", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodePlottingKuota
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeJadwal", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.KodeJadwal Is Nothing, DBNull.Value, UpdateRow.KodeJadwal)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalMulai", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.TanggalMulai Is Nothing, DBNull.Value, UpdateRow.TanggalMulai)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalBerakhir", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.TanggalBerakhir Is Nothing, DBNull.Value, UpdateRow.TanggalBerakhir)
                SqlTransObj.SqlCmd.Parameters.Add("@pJumlahTiketMax", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.JumlahTiketMax Is Nothing, DBNull.Value, UpdateRow.JumlahTiketMax)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' Tracks the new key, so a further Update without another BeginUpdate targets the row
            ' under its current key. This runs only when the batch completed.
            pkKodePlottingKuota = UpdateRow.KodePlottingKuota
            ' SUCCESS is set even if no row had the old key. In that case the UPDATE changes
            ' nothing, and Rows and IsHasResult show only whether a row exists under the new key.
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' The SELECT runs before the UPDATE, so Rows holds the matched rows with their old values. {0}
    ''' is the predicate used in both statements and {1} the raw SET list, for example
    ''' "JumlahTiketMax = 10, MB = 'x'".
    ''' </summary>
    Private FProcess_PlottingKuotaUF As String = "SELECT [KodePlottingKuota], [KodeAgen], [KodeJadwal], [TanggalMulai], [TanggalBerakhir], [JumlahTiketMax], [CB], [CO], [MB], [MO] FROM [Process_PlottingKuota] WHERE {0}; UPDATE [Process_PlottingKuota] SET {1} WHERE {0};"
    ''' <summary>
    ''' Result is SUCCESS even when nothing matched; IsHasResult tells whether any row matched.
    ''' Because the read-back shows pre-update values, seeing the new values needs a separate read.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FProcess_PlottingKuotaUF, Filter, SetValues)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_PlottingKuotaUF, Filter, SetValues)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Copies every staged row in InsertRow to the table in one SqlBulkCopy, without the per-row
    ''' read-back that Insert does, and leaves Rows untouched. An empty InsertRow sends a table with
    ''' no rows.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult
        Try
            Dim DT As DataTable = New DataTable("Process_PlottingKuota")
            ' Columns added without a type default to String; the copy converts the values to the
            ' destination column types.
            DT.Columns.Add("KodePlottingKuota")
            DT.Columns.Add("KodeAgen")
            DT.Columns.Add("KodeJadwal")
            DT.Columns.Add("TanggalMulai")
            DT.Columns.Add("TanggalBerakhir")
            DT.Columns.Add("JumlahTiketMax")
            DT.Columns.Add("CB")
            DT.Columns.Add("CO")
            DT.Columns.Add("MB")
            DT.Columns.Add("MO")
            For Each Row As Process_PlottingKuotaRow In InsertRow
                ' No column mappings are set, so SqlBulkCopy maps by ordinal. RowArray must supply
                ' its values in this column order, which in turn has to line up with the table's
                ' own column order.
                DT.Rows.Add(Row.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                ' Standalone mode opens a dedicated connection for the copy, and no transaction is
                ' started here.
                Using OpenSqlCon As SqlConnection = New SqlConnection(ConnectionString)
                    OpenSqlCon.Open()
                    Using BulkCopy As SqlBulkCopy = New SqlBulkCopy(OpenSqlCon)
                        BulkCopy.DestinationTableName = "Process_PlottingKuota"
                        BulkCopy.WriteToServer(DT)
                    End Using
                    DT.Dispose()
                    ExecResult.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Passing SqlCon together with SqlTrn enlists the copy in the caller's
                ' transaction, so a rollback there also undoes the inserted rows.
                Using BulkCopy As SqlBulkCopy = New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    BulkCopy.DestinationTableName = "Process_PlottingKuota"
                    BulkCopy.WriteToServer(DT)
                End Using
                DT.Dispose()
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only when WriteToServer did not throw; after a failure InsertRow keeps its
            ' rows.
            InsertRow.Clear()

        Catch ex As Exception
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Returns True when a row with this key exists, so True means the key is already taken. It
    ''' runs GetDataByKey, which replaces Rows and LastExecutionResult as a side effect. An
    ''' exception from opening the connection is rethrown unchanged, while database errors after
    ''' opening come back as FAILED inside GetDataByKey rather than being thrown here.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pKodePlottingKuota As String) As Boolean
        Try
            If GetDataByKey(pKodePlottingKuota).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Maps any reader with this column order into Rows. It reads only the current result set, does
    ''' not close the reader, and returns True when at least one row was read.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read()
            Dim R As Process_PlottingKuotaRow = New Process_PlottingKuotaRow
            ' Columns are read by fixed ordinal, so each SELECT feeding this method must list them
            ' in the class's standard order.
            R.KodePlottingKuota = Dr(0)
            R.KodeAgen = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            R.KodeJadwal = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
            R.TanggalMulai = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            R.TanggalBerakhir = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            ' As in BeginUpdate, a NULL ticket maximum becomes 0 rather than Nothing.
            If Dr.IsDBNull(5) Then
                R.JumlahTiketMax = 0
            Else
                R.JumlahTiketMax = Dr(5)
            End If
            R.CB = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
            R.CO = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            R.MB = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            R.MO = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            Rows.Add(R)
        End While
        ' Also False when the reader had no result set at all, as with Truncate.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function


End Class
