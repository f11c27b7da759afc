Imports System.Data.SqlClient


''' <summary>
''' Maps the Process_Rekapitulasi table to in-memory rows. Each query or write method builds SQL
''' from a fixed template, runs it through a data reader, and hands that reader to AssignResult,
''' which replaces the Rows list with the first result set that came back. Each command runs either
''' on its own connection built from ConnectionString or, after the SqlTrans constructor, on that
''' object's shared command, leaving connection and transaction handling to the caller. Single-row
''' updates follow a two-step protocol: BeginUpdate loads the row into UpdateRow and remembers its
''' key, the caller edits UpdateRow, and Update writes it back. Rows staged in InsertRow are written
''' by BulkInsert, and the DataTable property turns Rows into a table whose columns carry display
''' names.
''' </summary>
Public Class Process_Rekapitulasi
    ''' <summary>
    ''' Used only when no SqlTrans was supplied; each such call creates, opens and closes its own
    ''' SqlConnection from this string, so no connection is kept between calls.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader on the standalone path only. With CloseConnection, closing the
    ''' reader also closes the connection, and the explicit Connection.Close that follows is then
    ''' harmless. The shared transactional command is executed with the default behaviour, so its
    ''' connection stays open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of each command-running method and of BulkInsert, so it reflects the
    ''' latest call; Update's early return, when no key is pending, leaves it unchanged.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult()
    ''' <summary>
    ''' Holds the source/display column-name pairs for the DataTable property; PrepareNewColName
    ''' empties and refills it on every read of that property.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' Builds a new DataTable from the current Rows on each read, so a table already obtained does
    ''' not follow later changes to Rows. The typed columns are added in the same order as the 16
    ''' array slots filled below; adding, removing or reordering a column needs the matching change
    ''' in the loop and in PrepareNewColName.
    ''' </summary>
    Public ReadOnly Property Process_RekapitulasiDataTable As DataTable
        Get
            Dim dt As New DataTable("Process_Rekapitulasi")
            dt.Columns.Add("NoRekapitulasi", GetType(System.String))
            dt.Columns.Add("TglRekapitulasi", GetType(System.DateTime))
            dt.Columns.Add("KodeAgen", GetType(System.String))
            dt.Columns.Add("Catatan", GetType(System.String))
            dt.Columns.Add("QtyPengiriman", GetType(System.Int32))
            dt.Columns.Add("QtyPenerimaan", GetType(System.Int32))
            dt.Columns.Add("TotalTagihanPengiriman", GetType(System.Decimal))
            dt.Columns.Add("TotalKomisiPenerimaan", GetType(System.Decimal))
            dt.Columns.Add("TotalAkhir", GetType(System.Decimal))
            dt.Columns.Add("TipeTransaksi", GetType(System.String))
            dt.Columns.Add("Status", GetType(System.String))
            dt.Columns.Add("Bukti", GetType(System.String))
            dt.Columns.Add("CB", GetType(System.String))
            dt.Columns.Add("CO", GetType(System.DateTime))
            dt.Columns.Add("MB", GetType(System.String))
            dt.Columns.Add("MO", GetType(System.DateTime))

            ' Dim r(15) declares indexes 0 through 15, i.e. 16 slots, one per column, and Rows.Add
            ' with an object array fills columns by position. With Rows empty the table comes back
            ' with its columns but no rows.
            For Each rowItem In Rows
                Dim r(15) As Object
                r(0) = rowItem.NoRekapitulasi
                r(1) = rowItem.TglRekapitulasi
                r(2) = rowItem.KodeAgen
                r(3) = rowItem.Catatan
                r(4) = rowItem.QtyPengiriman
                r(5) = rowItem.QtyPenerimaan
                r(6) = rowItem.TotalTagihanPengiriman
                r(7) = rowItem.TotalKomisiPenerimaan
                r(8) = rowItem.TotalAkhir
                r(9) = rowItem.TipeTransaksi
                r(10) = rowItem.Status
                r(11) = rowItem.Bukti
                r(12) = rowItem.CB
                r(13) = rowItem.CO
                r(14) = rowItem.MB
                r(15) = rowItem.MO
                dt.Rows.Add(r)
            Next

            ' The name list is rebuilt just before use; ReplaceColumnName receives the filled
            ' table and the 16 pairs, and its return value is what callers get.
            PrepareNewColName()

            Return Common.ReplaceColumnName(dt, SubColNameList)
        End Get
    End Property
    ''' <summary>
    ''' Clearing first keeps the list at exactly 16 pairs however often this runs. Each pair's first
    ''' string must equal a column name added by the DataTable property, for example "TotalAkhir"
    ''' paired with "Total Akhir".
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
		SubColNameList.Add(New SubsColName("NoRekapitulasi", "No Rekapitulasi"))
        SubColNameList.Add(New SubsColName("TglRekapitulasi", "Tgl Rekapitulasi"))
        SubColNameList.Add(New SubsColName("KodeAgen", "Kode Agen"))
        SubColNameList.Add(New SubsColName("Catatan", "Catatan"))
        SubColNameList.Add(New SubsColName("QtyPengiriman", "Qty Pengiriman"))
        SubColNameList.Add(New SubsColName("QtyPenerimaan", "Qty Penerimaan"))
        SubColNameList.Add(New SubsColName("TotalTagihanPengiriman", "Total Tagihan Pengiriman"))
        SubColNameList.Add(New SubsColName("TotalKomisiPenerimaan", "Total Komisi Penerimaan"))
        SubColNameList.Add(New SubsColName("TotalAkhir", "Total Akhir"))
        SubColNameList.Add(New SubsColName("TipeTransaksi", "Tipe Transaksi"))
        SubColNameList.Add(New SubsColName("Status", "Status"))
        SubColNameList.Add(New SubsColName("Bukti", "Bukti"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub
    ''' <summary>
    ''' Returns the first loaded row; List indexing throws ArgumentOutOfRangeException when Rows is
    ''' empty, so check RowCount or an EMPTY result first. After BeginUpdate, Rows is empty and the
    ''' loaded row lives in UpdateRow instead.
    ''' </summary>
    Public ReadOnly Property Row() As Process_RekapitulasiRow
        Get
            Return Rows(0)
        End Get
    End Property
    ''' <summary>
    ''' Count left by the most recent AssignResult call, or zero after BeginUpdate has cleared the
    ''' list.
    ''' </summary>
    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property
    ''' <summary>
    ''' Replaced, not appended to, by each AssignResult call. After DeleteByKey or DeleteFilter it
    ''' holds the rows as they were before deletion, after Insert and Update the rows as stored, and
    ''' after UpdateFilter the rows as they were before the update.
    ''' </summary>
    Public Rows As New List(Of Process_RekapitulasiRow)
	''' <summary>
	''' Edit buffer for single-row updates: BeginUpdate replaces it with the loaded row, callers
	''' change its fields, and Update sends every field back; changing its NoRekapitulasi renames
	''' the key.
	''' </summary>
	Public UpdateRow As New Process_RekapitulasiRow
	''' <summary>
	''' Rows staged for BulkInsert; they are removed only after a successful write.
	''' </summary>
	Public InsertRow As New List(Of Process_RekapitulasiRow)

    ''' <summary>
    ''' Set only by the SqlTrans constructor. When present, each method reuses its SqlCmd, clearing
    ''' parameters each time, and BulkInsert uses its SqlCon and SqlTrn; this class never opens,
    ''' closes, commits or rolls back that connection.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Key remembered by BeginUpdate and used by Update in its WHERE clause; after a successful
    ''' Update it is set to UpdateRow.NoRekapitulasi, so a later Update targets the row under its
    ''' new key.
    ''' </summary>
    Private pkNoRekapitulasi As String = Nothing

    ''' <summary>
    ''' The column order in these templates is load-bearing: AssignResult and BeginUpdate read
    ''' fields by ordinal 0 to 15, so every SELECT must list the columns in exactly this order.
    ''' </summary>
    Private FProcess_RekapitulasiSA As String = "SELECT [NoRekapitulasi], [TglRekapitulasi], [KodeAgen], [Catatan], [QtyPengiriman], [QtyPenerimaan], [TotalTagihanPengiriman], [TotalKomisiPenerimaan], [TotalAkhir], [TipeTransaksi], [Status], [Bukti], [CB], [CO], [MB], [MO] FROM [Process_Rekapitulasi];"
    ''' <summary>
    ''' {0} receives the caller's filter text verbatim via String.Format, so it must be a complete
    ''' SQL condition such as [KodeAgen] = 'A1'.
    ''' </summary>
    Private FProcess_RekapitulasiSAF As String = "SELECT [NoRekapitulasi], [TglRekapitulasi], [KodeAgen], [Catatan], [QtyPengiriman], [QtyPenerimaan], [TotalTagihanPengiriman], [TotalKomisiPenerimaan], [TotalAkhir], [TipeTransaksi], [Status], [Bukti], [CB], [CO], [MB], [MO] FROM [Process_Rekapitulasi] WHERE {0};"
    ''' <summary>
    ''' {1} is the row count and {0} the filter; with no ORDER BY the server chooses which matching
    ''' rows make up the TOP set.
    ''' </summary>
    Private FProcess_RekapitulasiSAFTOPN As String = "SELECT TOP {1} [NoRekapitulasi], [TglRekapitulasi], [KodeAgen], [Catatan], [QtyPengiriman], [QtyPenerimaan], [TotalTagihanPengiriman], [TotalKomisiPenerimaan], [TotalAkhir], [TipeTransaksi], [Status], [Bukti], [CB], [CO], [MB], [MO] FROM [Process_Rekapitulasi] WHERE {0};"
    Private FProcess_RekapitulasiSK As String = "SELECT [NoRekapitulasi], [TglRekapitulasi], [KodeAgen], [Catatan], [QtyPengiriman], [QtyPenerimaan], [TotalTagihanPengiriman], [TotalKomisiPenerimaan], [TotalAkhir], [TipeTransaksi], [Status], [Bukti], [CB], [CO], [MB], [MO] FROM [Process_Rekapitulasi] WHERE [NoRekapitulasi] = @pNoRekapitulasi;"
    ''' <summary>
    ''' The trailing SELECT reads the new row back in the same batch, so AssignResult loads it into
    ''' Rows as the server stored it.
    ''' </summary>
    Private FProcess_RekapitulasiI As String = "INSERT INTO [Process_Rekapitulasi] ([NoRekapitulasi], [TglRekapitulasi], [KodeAgen], [Catatan], [QtyPengiriman], [QtyPenerimaan], [TotalTagihanPengiriman], [TotalKomisiPenerimaan], [TotalAkhir], [TipeTransaksi], [Status], [Bukti], [CB], [CO], [MB], [MO]) VALUES (@pNoRekapitulasi, @pTglRekapitulasi, @pKodeAgen, @pCatatan, @pQtyPengiriman, @pQtyPenerimaan, @pTotalTagihanPengiriman, @pTotalKomisiPenerimaan, @pTotalAkhir, @pTipeTransaksi, @pStatus, @pBukti, @pCB, @pCO, @pMB, @pMO); SELECT [NoRekapitulasi], [TglRekapitulasi], [KodeAgen], [Catatan], [QtyPengiriman], [QtyPenerimaan], [TotalTagihanPengiriman], [TotalKomisiPenerimaan], [TotalAkhir], [TipeTransaksi], [Status], [Bukti], [CB], [CO], [MB], [MO] FROM [Process_Rekapitulasi] WHERE [NoRekapitulasi] = @pNoRekapitulasi;"
    ''' <summary>
    ''' Selects the row before deleting it; the reader sees the SELECT's result set, so Rows ends up
    ''' holding the removed row and IsHasResult tells whether a row matched.
    ''' </summary>
    Private FProcess_RekapitulasiD As String = "SELECT [NoRekapitulasi], [TglRekapitulasi], [KodeAgen], [Catatan], [QtyPengiriman], [QtyPenerimaan], [TotalTagihanPengiriman], [TotalKomisiPenerimaan], [TotalAkhir], [TipeTransaksi], [Status], [Bukti], [CB], [CO], [MB], [MO] FROM [Process_Rekapitulasi] WHERE [NoRekapitulasi] = @pNoRekapitulasi; DELETE FROM [Process_Rekapitulasi] WHERE [NoRekapitulasi] = @pNoRekapitulasi;"
    ''' <summary>
    ''' Same select-then-delete pattern, with the filter text placed in both WHERE clauses so both
    ''' statements use the same condition.
    ''' </summary>
    Private FProcess_RekapitulasiDF As String = "SELECT [NoRekapitulasi], [TglRekapitulasi], [KodeAgen], [Catatan], [QtyPengiriman], [QtyPenerimaan], [TotalTagihanPengiriman], [TotalKomisiPenerimaan], [TotalAkhir], [TipeTransaksi], [Status], [Bukti], [CB], [CO], [MB], [MO] FROM [Process_Rekapitulasi] WHERE {0}; DELETE FROM [Process_Rekapitulasi] WHERE {0};"
    ''' <summary>
    ''' Produces no result set, so AssignResult leaves Rows empty and IsHasResult False even when
    ''' the truncate succeeds.
    ''' </summary>
    Private FProcess_RekapitulasiT As String = "TRUNCATE TABLE [Process_Rekapitulasi];"
    Private FProcess_RekapitulasiU As String = "UPDATE [Process_Rekapitulasi] SET [NoRekapitulasi] = @ppkNoRekapitulasi, [TglRekapitulasi] = @pTglRekapitulasi, [KodeAgen] = @pKodeAgen, [Catatan] = @pCatatan, [QtyPengiriman] = @pQtyPengiriman, [QtyPenerimaan] = @pQtyPenerimaan, [TotalTagihanPengiriman] = @pTotalTagihanPengiriman, [TotalKomisiPenerimaan] = @pTotalKomisiPenerimaan, [TotalAkhir] = @pTotalAkhir, [TipeTransaksi] = @pTipeTransaksi, [Status] = @pStatus, [Bukti] = @pBukti, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [NoRekapitulasi] = @pkNoRekapitulasi; SELECT [NoRekapitulasi], [TglRekapitulasi], [KodeAgen], [Catatan], [QtyPengiriman], [QtyPenerimaan], [TotalTagihanPengiriman], [TotalKomisiPenerimaan], [TotalAkhir], [TipeTransaksi], [Status], [Bukti], [CB], [CO], [MB], [MO] FROM [Process_Rekapitulasi] WHERE [NoRekapitulasi] = @ppkNoRekapitulasi;"
    ''' <summary>
    ''' The SELECT runs before the UPDATE, so Rows receives the matching rows with their values from
    ''' before SetValues, placed at {1}, is applied.
    ''' </summary>
    Private FProcess_RekapitulasiUF As String = "SELECT [NoRekapitulasi], [TglRekapitulasi], [KodeAgen], [Catatan], [QtyPengiriman], [QtyPenerimaan], [TotalTagihanPengiriman], [TotalKomisiPenerimaan], [TotalAkhir], [TipeTransaksi], [Status], [Bukti], [CB], [CO], [MB], [MO] FROM [Process_Rekapitulasi] WHERE {0}; UPDATE [Process_Rekapitulasi] SET {1} WHERE {0};"

    ''' <summary>
    ''' Standalone mode: each call opens and closes its own connection.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transactional mode: the object is only stored. Commands run on its SqlCmd, which this class
    ''' never opens, so that command's connection must already be open.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Loads every row of the table into Rows, returning EMPTY when the table has none and SUCCESS
    ''' otherwise.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlComm As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        ' The standalone path builds and opens a fresh command; the transactional path only
        ' retargets the shared SqlCmd, so one command object carries each call's text in turn.
        If SqlTransObj Is Nothing Then
            SqlComm = New SqlCommand
            SqlComm.Connection = New SqlConnection(ConnectionString)
            SqlComm.CommandType = CommandType.Text
            SqlComm.CommandTimeout = Common.CommandTimeout
            SqlComm.CommandText = FProcess_RekapitulasiSA
            ' Open runs outside the Try, so a failure to connect reaches the caller as an
            ' exception instead of a FAILED result.
            SqlComm.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_RekapitulasiSA
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlComm.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command may still carry parameters from the previous call; clearing
                ' them keeps anything from an earlier call from being sent with this query.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' AssignResult empties Rows before reading, so a previous result never mixes with this
            ' one.
            ExecResult.IsHasResult = AssignResult(Dr)
            ' Closing the reader frees the shared command for its next use; with the default
            ' CommandBehaviour it also closes the standalone connection.
            Dr.Close()
            Dr = Nothing

            ' The status is derived from Rows, so a query matching zero rows is EMPTY, not FAILED.
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' Any exception, including one raised while reading, ends here; Rows may then hold
            ' only the rows read before the failure.
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        ' Only the command this method created is closed and disposed; the shared transactional
        ' command is left to its owner.
        If SqlTransObj Is Nothing Then
            SqlComm.Connection.Close()
            SqlComm.Dispose()
        End If

        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Loads the rows whose NoRekapitulasi equals the given key into Rows; IsKeyAvailable and the
    ''' standalone path of Update call it.
    ''' </summary>
    Public Function GetDataByKey(ByVal pNoRekapitulasi As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlComm As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlComm = New SqlCommand
            SqlComm.Connection = New SqlConnection(ConnectionString)
            SqlComm.CommandType = CommandType.Text
            SqlComm.CommandTimeout = Common.CommandTimeout
            SqlComm.CommandText = FProcess_RekapitulasiSK
            SqlComm.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_RekapitulasiSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' The fresh command has no other parameters, so index 0 is the one just added.
                SqlComm.Parameters.Add("@pNoRekapitulasi", SqlDbType.VarChar)
                SqlComm.Parameters(0).Value = pNoRekapitulasi
                Dr = SqlComm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoRekapitulasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoRekapitulasi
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
            SqlComm.Connection.Close()
            SqlComm.Dispose()
        End If

        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Filter is formatted into the WHERE clause as SQL text, not bound as a parameter, so quoting
    ''' any string literal inside it is up to the caller. For example, Filter "[Status] = 'OK'"
    ''' yields "SELECT ... FROM [Process_Rekapitulasi] WHERE [Status] = 'OK';".
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlComm As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlComm = New SqlCommand
            SqlComm.Connection = New SqlConnection(ConnectionString)
            SqlComm.CommandType = CommandType.Text
            SqlComm.CommandTimeout = Common.CommandTimeout
            SqlComm.CommandText = String.Format(FProcess_RekapitulasiSAF, Filter)
            SqlComm.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_RekapitulasiSAF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlComm.ExecuteReader(CommandBehaviour)
            Else
                ' No parameters are bound here; clearing keeps parameters from an earlier call
                ' from being sent along with this batch.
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
            SqlComm.Connection.Close()
            SqlComm.Dispose()
        End If

        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Example: Filter "[KodeAgen] = 'A1'" with NumberOfRows 5 formats to "SELECT TOP 5 ... WHERE
    ''' [KodeAgen] = 'A1';", so Rows holds at most 5 rows.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlComm As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlComm = New SqlCommand
            SqlComm.Connection = New SqlConnection(ConnectionString)
            SqlComm.CommandType = CommandType.Text
            SqlComm.CommandTimeout = Common.CommandTimeout
            SqlComm.CommandText = String.Format(FProcess_RekapitulasiSAFTOPN, Filter, NumberOfRows)
            SqlComm.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_RekapitulasiSAFTOPN, Filter, NumberOfRows)
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlComm.ExecuteReader(CommandBehaviour)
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
            SqlComm.Connection.Close()
            SqlComm.Dispose()
        End If

        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Inserts one row and reloads it. Each argument is an Object so callers can pass Nothing for a
    ''' column; Nothing becomes DBNull.Value, and any other value goes to the typed parameter as
    ''' given. Parameters are added and then indexed in the same order, so index n refers to the
    ''' parameter just added.
    ''' </summary>
    Public Function Insert(ByVal pNoRekapitulasi As Object, ByVal pTglRekapitulasi As Object, ByVal pKodeAgen As Object, ByVal pCatatan As Object, ByVal pQtyPengiriman As Object, ByVal pQtyPenerimaan As Object, ByVal pTotalTagihanPengiriman As Object, ByVal pTotalKomisiPenerimaan As Object, ByVal pTotalAkhir As Object, ByVal pTipeTransaksi As Object, ByVal pStatus As Object, ByVal pBukti As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlComm As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlComm = New SqlCommand
            SqlComm.Connection = New SqlConnection(ConnectionString)
            SqlComm.CommandType = CommandType.Text
            SqlComm.CommandTimeout = Common.CommandTimeout
            SqlComm.CommandText = FProcess_RekapitulasiI
            SqlComm.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_RekapitulasiI
        End If

        Try
            If SqlTransObj Is Nothing Then
                SqlComm.Parameters.Add("@pNoRekapitulasi", SqlDbType.VarChar)
                ' IIf evaluates both of its branches before choosing, which is harmless here
                ' because both are plain values.
                SqlComm.Parameters(0).Value = IIf(pNoRekapitulasi Is Nothing, DBNull.Value, pNoRekapitulasi)
                SqlComm.Parameters.Add("@pTglRekapitulasi", SqlDbType.DateTime)
                SqlComm.Parameters(1).Value = IIf(pTglRekapitulasi Is Nothing, DBNull.Value, pTglRekapitulasi)
                SqlComm.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlComm.Parameters(2).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlComm.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlComm.Parameters(3).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                SqlComm.Parameters.Add("@pQtyPengiriman", SqlDbType.Int)
                SqlComm.Parameters(4).Value = IIf(pQtyPengiriman Is Nothing, DBNull.Value, pQtyPengiriman)
                SqlComm.Parameters.Add("@pQtyPenerimaan", SqlDbType.Int)
                SqlComm.Parameters(5).Value = IIf(pQtyPenerimaan Is Nothing, DBNull.Value, pQtyPenerimaan)
                SqlComm.Parameters.Add("@pTotalTagihanPengiriman", SqlDbType.Decimal)
                SqlComm.Parameters(6).Value = IIf(pTotalTagihanPengiriman Is Nothing, DBNull.Value, pTotalTagihanPengiriman)
                SqlComm.Parameters.Add("@pTotalKomisiPenerimaan", SqlDbType.Decimal)
                SqlComm.Parameters(7).Value = IIf(pTotalKomisiPenerimaan Is Nothing, DBNull.Value, pTotalKomisiPenerimaan)
                SqlComm.Parameters.Add("@pTotalAkhir", SqlDbType.Decimal)
                SqlComm.Parameters(8).Value = IIf(pTotalAkhir Is Nothing, DBNull.Value, pTotalAkhir)
                SqlComm.Parameters.Add("@pTipeTransaksi", SqlDbType.VarChar)
                SqlComm.Parameters(9).Value = IIf(pTipeTransaksi Is Nothing, DBNull.Value, pTipeTransaksi)
                SqlComm.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlComm.Parameters(10).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
                SqlComm.Parameters.Add("@pBukti", SqlDbType.VarChar)
                SqlComm.Parameters(11).Value = IIf(pBukti Is Nothing, DBNull.Value, pBukti)
                SqlComm.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlComm.Parameters(12).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlComm.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlComm.Parameters(13).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlComm.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlComm.Parameters(14).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlComm.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlComm.Parameters(15).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                ' The batch runs the INSERT and then the SELECT; the reader's result set comes
                ' from the SELECT, so Rows receives the row as stored.
                Dr = SqlComm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoRekapitulasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pNoRekapitulasi Is Nothing, DBNull.Value, pNoRekapitulasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglRekapitulasi", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTglRekapitulasi Is Nothing, DBNull.Value, pTglRekapitulasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pQtyPengiriman", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pQtyPengiriman Is Nothing, DBNull.Value, pQtyPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pQtyPenerimaan", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pQtyPenerimaan Is Nothing, DBNull.Value, pQtyPenerimaan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTotalTagihanPengiriman", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pTotalTagihanPengiriman Is Nothing, DBNull.Value, pTotalTagihanPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pTotalKomisiPenerimaan", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pTotalKomisiPenerimaan Is Nothing, DBNull.Value, pTotalKomisiPenerimaan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTotalAkhir", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pTotalAkhir Is Nothing, DBNull.Value, pTotalAkhir)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeTransaksi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pTipeTransaksi Is Nothing, DBNull.Value, pTipeTransaksi)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pBukti", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pBukti Is Nothing, DBNull.Value, pBukti)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' SUCCESS is set without checking Rows; a constraint violation or type error from the
            ' INSERT raises an exception and yields FAILED instead.
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlComm.Connection.Close()
            SqlComm.Dispose()
        End If

        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Deletes by key and reports what was removed. Rows receives the row read just before the
    ''' DELETE, and IsHasResult is False when no row had the key, while Result is still SUCCESS.
    ''' </summary>
    Public Function DeleteByKey(ByVal pNoRekapitulasi As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlComm As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlComm = New SqlCommand
            SqlComm.Connection = New SqlConnection(ConnectionString)
            SqlComm.CommandType = CommandType.Text
            SqlComm.CommandTimeout = Common.CommandTimeout
            SqlComm.CommandText = FProcess_RekapitulasiD
            SqlComm.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_RekapitulasiD
        End If

        Try
            If SqlTransObj Is Nothing Then
                SqlComm.Parameters.Add("@pNoRekapitulasi", SqlDbType.VarChar)
                SqlComm.Parameters(0).Value = pNoRekapitulasi
                Dr = SqlComm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoRekapitulasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoRekapitulasi
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(Dr)
            ' Closing the reader lets the batch run to its end, so the DELETE that follows the
            ' SELECT completes before SUCCESS is reported.
            Dr.Close()
            Dr = Nothing

            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try


        If SqlTransObj Is Nothing Then
            SqlComm.Connection.Close()
            SqlComm.Dispose()
        End If

        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' The filter goes verbatim into both WHERE clauses, and Rows receives every row the SELECT
    ''' matched before the DELETE removed them. A filter such as "1 = 1" selects and deletes every
    ''' row.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlComm As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlComm = New SqlCommand
            SqlComm.Connection = New SqlConnection(ConnectionString)
            SqlComm.CommandType = CommandType.Text
            SqlComm.CommandTimeout = Common.CommandTimeout
            SqlComm.CommandText = String.Format(FProcess_RekapitulasiDF, Filter)
            SqlComm.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_RekapitulasiDF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlComm.ExecuteReader(CommandBehaviour)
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
            SqlComm.Connection.Close()
            SqlComm.Dispose()
        End If

        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Empties the table. Because TRUNCATE returns no rows, Rows is cleared and IsHasResult is
    ''' False even on success; only Result tells success from failure.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlComm As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlComm = New SqlCommand
            SqlComm.Connection = New SqlConnection(ConnectionString)
            SqlComm.CommandType = CommandType.Text
            SqlComm.CommandTimeout = Common.CommandTimeout
            SqlComm.CommandText = FProcess_RekapitulasiT
            SqlComm.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_RekapitulasiT
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlComm.ExecuteReader(CommandBehaviour)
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
            SqlComm.Connection.Close()
            SqlComm.Dispose()
        End If

        LastExecutionResult = ExecResult
        Return ExecResult
    End Function


    ''' <summary>
    ''' First half of the single-row update protocol: it remembers the key, then reads the row into
    ''' UpdateRow. The key is stored before the query, so it stays set even when no row is found or
    ''' the read fails, and a later Update still runs against it.
    ''' </summary>
    Public Function BeginUpdate(ByVal pNoRekapitulasi As String) As ExecutionResult
        pkNoRekapitulasi = pNoRekapitulasi
        Dim ExecResult As New ExecutionResult
        Dim SqlComm As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlComm = New SqlCommand
            SqlComm.Connection = New SqlConnection(ConnectionString)
            SqlComm.CommandType = CommandType.Text
            SqlComm.CommandTimeout = Common.CommandTimeout
            SqlComm.CommandText = FProcess_RekapitulasiSK
            SqlComm.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_RekapitulasiSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                SqlComm.Parameters.Add("@pNoRekapitulasi", SqlDbType.VarChar)
                SqlComm.Parameters(0).Value = pNoRekapitulasi
                Dr = SqlComm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoRekapitulasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoRekapitulasi
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows is emptied and not refilled here, so after this call the loaded row exists only
            ' in UpdateRow and Row would throw.
            Rows.Clear()
            ' A fresh UpdateRow on each call keeps values from an earlier BeginUpdate out of this
            ' row's fields.
            UpdateRow = New Process_RekapitulasiRow
            ' Result starts as EMPTY and becomes SUCCESS inside the loop, so a key with no row
            ' returns EMPTY; if more than one row matched, the last one read wins.
            ExecResult.Result = RESULTTYPE.EMPTY
            While Dr.Read
                ' The field reads mirror AssignResult ordinal for ordinal, and NoRekapitulasi is
                ' read without a DBNull check.
                UpdateRow.NoRekapitulasi = Dr(0)
                UpdateRow.TglRekapitulasi = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
                UpdateRow.KodeAgen = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
                UpdateRow.Catatan = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
                ' A NULL quantity is loaded as 0, and Update later writes that 0 back, so after
                ' any Update of this row the stored quantity is 0 rather than NULL.
                If Dr.IsDBNull(4) Then
                    UpdateRow.QtyPengiriman = 0
                Else
                    UpdateRow.QtyPengiriman = Dr(4)
                End If
                If Dr.IsDBNull(5) Then
                    UpdateRow.QtyPenerimaan = 0
                Else
                    UpdateRow.QtyPenerimaan = Dr(5)
                End If
                ' NULL totals stay Nothing; non-NULL values pass through CDbl, a conversion to
                ' Double, before reaching the row's property.
                If Dr.IsDBNull(6) Then
                    UpdateRow.TotalTagihanPengiriman = Nothing
                Else
                    UpdateRow.TotalTagihanPengiriman = CDbl(Dr(6))
                End If
                If Dr.IsDBNull(7) Then
                    UpdateRow.TotalKomisiPenerimaan = Nothing
                Else
                    UpdateRow.TotalKomisiPenerimaan = CDbl(Dr(7))
                End If
                If Dr.IsDBNull(8) Then
                    UpdateRow.TotalAkhir = Nothing
                Else
                    UpdateRow.TotalAkhir = CDbl(Dr(8))
                End If
                UpdateRow.TipeTransaksi = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
                UpdateRow.Status = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
                UpdateRow.Bukti = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
                UpdateRow.CB = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
                UpdateRow.CO = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
                UpdateRow.MB = IIf(Dr.IsDBNull(14), Nothing, Dr(14))
                UpdateRow.MO = IIf(Dr.IsDBNull(15), Nothing, Dr(15))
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
            SqlComm.Connection.Close()
            SqlComm.Dispose()
        End If

        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Second half of the protocol: writes every UpdateRow field to the row whose key BeginUpdate
    ''' stored.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' Without a pending key there is nothing to target, so a new ExecutionResult is returned
        ' and LastExecutionResult keeps its previous value.
        If pkNoRekapitulasi = Nothing Then
            Return New ExecutionResult
        End If

        Dim ExecResult As New ExecutionResult
        Dim SqlComm As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlComm = New SqlCommand
            SqlComm.Connection = New SqlConnection(ConnectionString)
            SqlComm.CommandType = CommandType.Text
            SqlComm.CommandTimeout = Common.CommandTimeout
            SqlComm.CommandText = FProcess_RekapitulasiU
            SqlComm.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_RekapitulasiU
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' On the standalone path a separate key lookup runs first on its own connection,
                ' replacing Rows and LastExecutionResult. Both are replaced again below when the
                ' update succeeds; if the update fails, Rows keeps what this lookup loaded.
                GetDataByKey(pkNoRekapitulasi)
                ' Example: BeginUpdate("R1") followed by UpdateRow.NoRekapitulasi = "R2" binds
                ' @pkNoRekapitulasi to "R1" and @ppkNoRekapitulasi to "R2", so row R1 is renamed
                ' R2 and the trailing SELECT finds it under R2.
                SqlComm.Parameters.Add("@pkNoRekapitulasi", SqlDbType.VarChar)
                SqlComm.Parameters(0).Value = pkNoRekapitulasi
                SqlComm.Parameters.Add("@ppkNoRekapitulasi", SqlDbType.VarChar)
                SqlComm.Parameters(1).Value = UpdateRow.NoRekapitulasi
                SqlComm.Parameters.Add("@pTglRekapitulasi", SqlDbType.DateTime)
                SqlComm.Parameters(2).Value = IIf(UpdateRow.TglRekapitulasi Is Nothing, DBNull.Value, UpdateRow.TglRekapitulasi)
                SqlComm.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlComm.Parameters(3).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                SqlComm.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlComm.Parameters(4).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                SqlComm.Parameters.Add("@pQtyPengiriman", SqlDbType.Int)
                ' CObj boxes the quantity so that Is Nothing can be applied to it; a NULL read by
                ' BeginUpdate has already become 0.
                SqlComm.Parameters(5).Value = IIf(CObj(UpdateRow.QtyPengiriman) Is Nothing, DBNull.Value, UpdateRow.QtyPengiriman)
                SqlComm.Parameters.Add("@pQtyPenerimaan", SqlDbType.Int)
                SqlComm.Parameters(6).Value = IIf(CObj(UpdateRow.QtyPenerimaan) Is Nothing, DBNull.Value, UpdateRow.QtyPenerimaan)
                SqlComm.Parameters.Add("@pTotalTagihanPengiriman", SqlDbType.Decimal)
                SqlComm.Parameters(7).Value = IIf(UpdateRow.TotalTagihanPengiriman Is Nothing, DBNull.Value, UpdateRow.TotalTagihanPengiriman)
                SqlComm.Parameters.Add("@pTotalKomisiPenerimaan", SqlDbType.Decimal)
                SqlComm.Parameters(8).Value = IIf(UpdateRow.TotalKomisiPenerimaan Is Nothing, DBNull.Value, UpdateRow.TotalKomisiPenerimaan)
                SqlComm.Parameters.Add("@pTotalAkhir", SqlDbType.Decimal)
                SqlComm.Parameters(9).Value = IIf(UpdateRow.TotalAkhir Is Nothing, DBNull.Value, UpdateRow.TotalAkhir)
                SqlComm.Parameters.Add("@pTipeTransaksi", SqlDbType.VarChar)
                SqlComm.Parameters(10).Value = IIf(UpdateRow.TipeTransaksi Is Nothing, DBNull.Value, UpdateRow.TipeTransaksi)
                SqlComm.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlComm.Parameters(11).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
                SqlComm.Parameters.Add("@pBukti", SqlDbType.VarChar)
                SqlComm.Parameters(12).Value = IIf(UpdateRow.Bukti Is Nothing, DBNull.Value, UpdateRow.Bukti)
                SqlComm.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlComm.Parameters(13).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlComm.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlComm.Parameters(14).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlComm.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlComm.Parameters(15).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlComm.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlComm.Parameters(16).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                Dr = SqlComm.ExecuteReader(CommandBehaviour)
            Else
                ' The transactional branch binds the same 17 parameters in the same order but
                ' skips the preliminary key lookup.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkNoRekapitulasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkNoRekapitulasi
                SqlTransObj.SqlCmd.Parameters.Add("@ppkNoRekapitulasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.NoRekapitulasi
                SqlTransObj.SqlCmd.Parameters.Add("@pTglRekapitulasi", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.TglRekapitulasi Is Nothing, DBNull.Value, UpdateRow.TglRekapitulasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pQtyPengiriman", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(CObj(UpdateRow.QtyPengiriman) Is Nothing, DBNull.Value, UpdateRow.QtyPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pQtyPenerimaan", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(CObj(UpdateRow.QtyPenerimaan) Is Nothing, DBNull.Value, UpdateRow.QtyPenerimaan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTotalTagihanPengiriman", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.TotalTagihanPengiriman Is Nothing, DBNull.Value, UpdateRow.TotalTagihanPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pTotalKomisiPenerimaan", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.TotalKomisiPenerimaan Is Nothing, DBNull.Value, UpdateRow.TotalKomisiPenerimaan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTotalAkhir", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.TotalAkhir Is Nothing, DBNull.Value, UpdateRow.TotalAkhir)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeTransaksi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.TipeTransaksi Is Nothing, DBNull.Value, UpdateRow.TipeTransaksi)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
                SqlTransObj.SqlCmd.Parameters.Add("@pBukti", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.Bukti Is Nothing, DBNull.Value, UpdateRow.Bukti)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows receives what the trailing SELECT found under the new key. Result stays SUCCESS
            ' even when the UPDATE matched nothing, so IsHasResult is the field to check.
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' Moving the remembered key to the new value lets a second Update on this object find
            ' the row it just renamed; this line is reached only on success, so after a failure
            ' the old key stays.
            pkNoRekapitulasi = UpdateRow.NoRekapitulasi

            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlComm.Connection.Close()
            SqlComm.Dispose()
        End If

        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Example: Filter "[KodeAgen] = 'A1'" with SetValues "[Status] = 'Y'" produces "SELECT ...
    ''' WHERE [KodeAgen] = 'A1'; UPDATE [Process_Rekapitulasi] SET [Status] = 'Y' WHERE [KodeAgen] =
    ''' 'A1';". Both strings are inserted as SQL text, and Rows receives the matching rows as they
    ''' were before the update.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlComm As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlComm = New SqlCommand
            SqlComm.Connection = New SqlConnection(ConnectionString)
            SqlComm.CommandType = CommandType.Text
            SqlComm.CommandTimeout = Common.CommandTimeout
            SqlComm.CommandText = String.Format(FProcess_RekapitulasiUF, Filter, SetValues)
            SqlComm.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_RekapitulasiUF, Filter, SetValues)
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlComm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' The reader holds the SELECT's rows; closing it afterwards lets the following UPDATE
            ' run to completion.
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
            SqlComm.Connection.Close()
            SqlComm.Dispose()
        End If

        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Writes all staged InsertRow rows in one SqlBulkCopy operation instead of one INSERT per row;
    ''' Rows and IsHasResult are not touched.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Try
            ' Columns added by name only default to String, so SqlBulkCopy converts each value to
            ' the destination column type. With no ColumnMappings it matches columns by position,
            ' so this order, and the order of each RowArray, must follow the table's column order.
            Dim dt As New DataTable("Process_Rekapitulasi")
            dt.Columns.Add("NoRekapitulasi")
            dt.Columns.Add("TglRekapitulasi")
            dt.Columns.Add("KodeAgen")
            dt.Columns.Add("Catatan")
            dt.Columns.Add("QtyPengiriman")
            dt.Columns.Add("QtyPenerimaan")
            dt.Columns.Add("TotalTagihanPengiriman")
            dt.Columns.Add("TotalKomisiPenerimaan")
            dt.Columns.Add("TotalAkhir")
            dt.Columns.Add("TipeTransaksi")
            dt.Columns.Add("Status")
            dt.Columns.Add("Bukti")
            dt.Columns.Add("CB")
            dt.Columns.Add("CO")
            dt.Columns.Add("MB")
            dt.Columns.Add("MO")

            ' With InsertRow empty, the table sent to the server has no rows.
            For Each rowItem In InsertRow
                dt.Rows.Add(rowItem.RowArray)
            Next

            ' Standalone path: the Using blocks close the connection and dispose the bulk copy
            ' even when WriteToServer throws.
            If SqlTransObj Is Nothing Then
                Using Sqlcon As New SqlConnection(ConnectionString)
                    Sqlcon.Open()
                    Using sqlBulk As New SqlBulkCopy(Sqlcon)
                        sqlBulk.DestinationTableName = "Process_Rekapitulasi"
                        sqlBulk.WriteToServer(dt)
                    End Using
                End Using
            Else
                ' Transactional path: the bulk copy runs on the caller's connection inside its
                ' transaction SqlTrn, so a rollback by the caller also undoes these rows.
                Using sqlBulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    sqlBulk.DestinationTableName = "Process_Rekapitulasi"
                    sqlBulk.WriteToServer(dt)
                End Using
            End If

            dt.Dispose()
            ExecResult.Result = RESULTTYPE.SUCCESS
            ' Staged rows are cleared only after a successful write; after a failure they remain
            ' in InsertRow, and calling BulkInsert again resends all of them.
            InsertRow.Clear()
        Catch ex As Exception
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Returns True when GetDataByKey found a row with this key, meaning the key is already present
    ''' in the table. As a side effect, that lookup replaces Rows and LastExecutionResult.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pNoRekapitulasi As String) As Boolean
        Try
            If GetDataByKey(pNoRekapitulasi).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Rethrows unchanged; an exception can arrive here from GetDataByKey opening its
            ' connection, which happens outside its Try.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Used by the query and write methods other than BeginUpdate and BulkInsert. It empties Rows,
    ''' then turns each record of the reader's current result set into a row, reading fields by
    ''' ordinal 0 to 15. A filter matching 3 records leaves Rows.Count at 3 and returns True, while
    ''' a truncate leaves 0 and returns False. The caller owns the reader and closes it afterwards.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        Rows.Clear()
        Do While Dr.Read
            Dim r As New Process_RekapitulasiRow
            ' NoRekapitulasi is assigned without a DBNull check, unlike the other fields.
            r.NoRekapitulasi = Dr(0)
            r.TglRekapitulasi = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            r.KodeAgen = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
            r.Catatan = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            ' A NULL quantity becomes 0, so in Rows and in the DataTable a NULL and a stored 0
            ' look the same.
            If Dr.IsDBNull(4) Then
                r.QtyPengiriman = 0
            Else
                r.QtyPengiriman = Dr(4)
            End If
            If Dr.IsDBNull(5) Then
                r.QtyPenerimaan = 0
            Else
                r.QtyPenerimaan = Dr(5)
            End If
            ' NULL totals stay Nothing; non-NULL values are converted with CDbl before being
            ' assigned.
            If Dr.IsDBNull(6) Then
                r.TotalTagihanPengiriman = Nothing
            Else
                r.TotalTagihanPengiriman = CDbl(Dr(6))
            End If
            If Dr.IsDBNull(7) Then
                r.TotalKomisiPenerimaan = Nothing
            Else
                r.TotalKomisiPenerimaan = CDbl(Dr(7))
            End If
            If Dr.IsDBNull(8) Then
                r.TotalAkhir = Nothing
            Else
                r.TotalAkhir = CDbl(Dr(8))
            End If
            ' IIf evaluates Dr(n) even when the field is NULL, which yields DBNull there, but it
            ' then picks Nothing for the row.
            r.TipeTransaksi = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            r.Status = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
            r.Bukti = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
            r.CB = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
            r.CO = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
            r.MB = IIf(Dr.IsDBNull(14), Nothing, Dr(14))
            r.MO = IIf(Dr.IsDBNull(15), Nothing, Dr(15))

            Rows.Add(r)
        Loop
        ' The return value depends only on how many rows this call just loaded.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
