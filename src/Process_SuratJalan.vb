Imports System.Data.SqlClient
Imports System.Data

''' <summary>
''' Reads and writes rows of the Process_SuratJalan table in SQL Server, keeping the rows from the
''' latest read in Rows and the outcome of each call in LastExecutionResult. A method either opens
''' its own SqlConnection from ConnectionString and closes it afterwards, or, when the object is
''' built with a SqlTrans, runs on that object's shared SqlCmd so the work joins the caller's
''' transaction. Every method except BeginUpdate and BulkInsert passes its reader to AssignResult,
''' which replaces Rows with the batch's current result set. Changing one row takes a fixed order of
''' calls: BeginUpdate loads the row into UpdateRow and remembers its key, the caller edits
''' UpdateRow, and then Update writes it back. Bulk loading also works in two steps: rows are queued
''' in InsertRow, then BulkInsert sends them in one copy and empties the queue.
''' </summary>
Public Class Process_SuratJalan

    ''' <summary>
    ''' Read only on the standalone path, that is, when no SqlTrans was given; each method opens a
    ''' new connection from it.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the standalone path. With the default CloseConnection,
    ''' closing the reader also closes the connection that the method opened.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of nearly every call. Update's early return leaves it unchanged, so
    ''' it can still hold the result of an earlier operation.
    ''' </summary>
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    ''' <summary>
    ''' Replaced by AssignResult after each query, so it holds only the rows from the most recent
    ''' call, never an accumulation.
    ''' </summary>
    Public Rows As New List(Of Process_SuratJalanRow)
    ''' <summary>
    ''' Filled by BeginUpdate and read field by field by Update; the caller edits it between those
    ''' two calls.
    ''' </summary>
    Public UpdateRow As New Process_SuratJalanRow
    ''' <summary>
    ''' Queue for BulkInsert, which empties it only after a successful copy.
    ''' </summary>
    Public InsertRow As New List(Of Process_SuratJalanRow)
    ''' <summary>
    ''' Pairs of raw column name and display heading, rebuilt by PrepareNewColName just before the
    ''' DataTable property uses it.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)

    ''' <summary>
    ''' Returns the first entry of Rows, so callers must check RowCount or the result first; on an
    ''' empty list the List indexer throws ArgumentOutOfRangeException.
    ''' </summary>
    Public ReadOnly Property Row As Process_SuratJalanRow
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
    ''' Builds a new DataTable from the current Rows on every access, with typed columns in the same
    ''' order as the SELECT lists, then renames the headings through ReplaceColumnName using the
    ''' list PrepareNewColName has just rebuilt.
    ''' </summary>
    Public ReadOnly Property Process_SuratJalanDataTable As DataTable
        Get
            Dim dt As New DataTable("Process_SuratJalan")
            dt.Columns.Add("NoSuratJalan", GetType(String))
            dt.Columns.Add("TglSuratJalan", GetType(DateTime))
            dt.Columns.Add("KodeDestinasi", GetType(String))
            dt.Columns.Add("KodePerjalanan", GetType(String))
            dt.Columns.Add("KodeAgenPembuat", GetType(String))
            dt.Columns.Add("KodeAgenPenerima", GetType(String))
            dt.Columns.Add("Catatan", GetType(String))
            dt.Columns.Add("StatusKonfirmasiKenek", GetType(String))
            dt.Columns.Add("StatusKonfirmasi", GetType(String))
            dt.Columns.Add("CB", GetType(String))
            dt.Columns.Add("CO", GetType(DateTime))
            dt.Columns.Add("MB", GetType(String))
            dt.Columns.Add("MO", GetType(DateTime))

            ' DataRowCollection.Add assigns values by position, so the argument order here must
            ' match the column order declared above.
            For Each r As Process_SuratJalanRow In Rows
                dt.Rows.Add(r.NoSuratJalan, r.TglSuratJalan, r.KodeDestinasi, r.KodePerjalanan, r.KodeAgenPembuat, r.KodeAgenPenerima, r.Catatan, r.StatusKonfirmasiKenek, r.StatusKonfirmasi, r.CB, r.CO,
                            r.MB,
                            r.MO)
            Next

            ' The list is rebuilt right before the rename, so its contents are always the full set
            ' of thirteen pairs when ReplaceColumnName receives it.
            PrepareNewColName()
            Return ReplaceColumnName(dt, SubColNameList)

        End Get
    End Property

    Public Sub PrepareNewColName()
        ' Clearing first stops repeated reads of the DataTable property from stacking duplicate
        ' pairs in the list.
        SubColNameList.Clear()

        SubColNameList.Add(New SubsColName("NoSuratJalan", "No Surat Jalan"))
        SubColNameList.Add(New SubsColName("TglSuratJalan", "Tgl Surat Jalan"))
        SubColNameList.Add(New SubsColName("KodeDestinasi", "Kode Destinasi"))
        SubColNameList.Add(New SubsColName("KodePerjalanan", "Kode Perjalanan"))
        SubColNameList.Add(New SubsColName("KodeAgenPembuat", "Kode Agen Pembuat"))
        SubColNameList.Add(New SubsColName("KodeAgenPenerima", "Kode Agen Penerima"))
        SubColNameList.Add(New SubsColName("Catatan", "Catatan"))
        SubColNameList.Add(New SubsColName("StatusKonfirmasiKenek", "Status Konfirmasi Kenek"))
        SubColNameList.Add(New SubsColName("StatusKonfirmasi", "Status Konfirmasi"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))

    End Sub

#Region "Command"
    ''' <summary>
    ''' Every SELECT below lists the same thirteen columns in the same order, and AssignResult and
    ''' BeginUpdate read them by ordinal, so adding or moving a column means changing all templates
    ''' and both readers together.
    ''' </summary>
    Private FProcess_SuratJalanSA As String = "SELECT [NoSuratJalan], [TglSuratJalan], [KodeDestinasi], [KodePerjalanan], [KodeAgenPembuat], [KodeAgenPenerima], [Catatan], [StatusKonfirmasiKenek], [StatusKonfirmasi], [CB], [CO], [MB], [MO] FROM [Process_SuratJalan];"
    ''' <summary>
    ''' String.Format puts the caller's filter text into {0} as is, so it must be a complete SQL
    ''' condition such as KodeDestinasi = 'X'. An empty filter leaves "WHERE ;", which SQL Server
    ''' rejects, and the method then reports FAILED.
    ''' </summary>
    Private FProcess_SuratJalanSAF As String = "SELECT [NoSuratJalan], [TglSuratJalan], [KodeDestinasi], [KodePerjalanan], [KodeAgenPembuat], [KodeAgenPenerima], [Catatan], [StatusKonfirmasiKenek], [StatusKonfirmasi], [CB], [CO], [MB], [MO] FROM [Process_SuratJalan] WHERE {0};"
    ''' <summary>
    ''' {0} takes the filter and {1} the row count. For example, the filter CB IS NULL with 5 gives
    ''' SELECT TOP 5 ... WHERE CB IS NULL. With no ORDER BY, SQL Server chooses which rows come
    ''' back.
    ''' </summary>
    Private FProcess_SuratJalanSAFTOPN As String = "SELECT TOP {1} [NoSuratJalan], [TglSuratJalan], [KodeDestinasi], [KodePerjalanan], [KodeAgenPembuat], [KodeAgenPenerima], [Catatan], [StatusKonfirmasiKenek], [StatusKonfirmasi], [CB], [CO], [MB], [MO] FROM [Process_SuratJalan] WHERE {0};"
    Private FProcess_SuratJalanSK As String = "SELECT [NoSuratJalan], [TglSuratJalan], [KodeDestinasi], [KodePerjalanan], [KodeAgenPembuat], [KodeAgenPenerima], [Catatan], [StatusKonfirmasiKenek], [StatusKonfirmasi], [CB], [CO], [MB], [MO] FROM [Process_SuratJalan] WHERE [NoSuratJalan] = @pNoSuratJalan;"
    ''' <summary>
    ''' The insert and a read-back by the same key go in one batch, so after Insert, Rows holds the
    ''' row as it is stored.
    ''' </summary>
    Private FProcess_SuratJalanI As String = "INSERT INTO [Process_SuratJalan] ([NoSuratJalan], [TglSuratJalan], [KodeDestinasi], [KodePerjalanan], [KodeAgenPembuat], [KodeAgenPenerima], [Catatan], [StatusKonfirmasiKenek], [StatusKonfirmasi], [CB], [CO], [MB], [MO]) VALUES (@pNoSuratJalan, @pTglSuratJalan, @pKodeDestinasi, @pKodePerjalanan, @pKodeAgenPembuat, @pKodeAgenPenerima, @pCatatan, @pStatusKonfirmasiKenek, @pStatusKonfirmasi, @pCB, @pCO, @pMB, @pMO); SELECT [NoSuratJalan], [TglSuratJalan], [KodeDestinasi], [KodePerjalanan], [KodeAgenPembuat], [KodeAgenPenerima], [Catatan], [StatusKonfirmasiKenek], [StatusKonfirmasi], [CB], [CO], [MB], [MO] FROM [Process_SuratJalan] WHERE [NoSuratJalan] = @pNoSuratJalan;"
    ''' <summary>
    ''' The SELECT comes before the DELETE so the reader returns the rows as they were before
    ''' removal; if the order were swapped, the read would find nothing.
    ''' </summary>
    Private FProcess_SuratJalanD As String = "SELECT [NoSuratJalan], [TglSuratJalan], [KodeDestinasi], [KodePerjalanan], [KodeAgenPembuat], [KodeAgenPenerima], [Catatan], [StatusKonfirmasiKenek], [StatusKonfirmasi], [CB], [CO], [MB], [MO] FROM [Process_SuratJalan] WHERE [NoSuratJalan] = @pNoSuratJalan; DELETE FROM [Process_SuratJalan] WHERE [NoSuratJalan] = @pNoSuratJalan;"
    ''' <summary>
    ''' The same {0} text fills both WHERE clauses, so the rows captured in Rows are selected by the
    ''' same condition that picks the rows to delete.
    ''' </summary>
    Private FProcess_SuratJalanDF As String = "SELECT [NoSuratJalan], [TglSuratJalan], [KodeDestinasi], [KodePerjalanan], [KodeAgenPembuat], [KodeAgenPenerima], [Catatan], [StatusKonfirmasiKenek], [StatusKonfirmasi], [CB], [CO], [MB], [MO] FROM [Process_SuratJalan] WHERE {0}; DELETE FROM [Process_SuratJalan] WHERE {0};"
    ''' <summary>
    ''' This statement produces no result set, so AssignResult finds nothing to read and leaves Rows
    ''' empty.
    ''' </summary>
    Private FProcess_SuratJalanT As String = "TRUNCATE TABLE [Process_SuratJalan];"
    Private FProcess_SuratJalanU As String = "UPDATE [Process_SuratJalan] SET [NoSuratJalan] = @ppkNoSuratJalan, [TglSuratJalan] = @pTglSuratJalan, [KodeDestinasi] = @pKodeDestinasi, [KodePerjalanan] = @pKodePerjalanan, [KodeAgenPembuat] = @pKodeAgenPembuat, [KodeAgenPenerima] = @pKodeAgenPenerima, [Catatan] = @pCatatan, [StatusKonfirmasiKenek] = @pStatusKonfirmasiKenek, [StatusKonfirmasi] = @pStatusKonfirmasi, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [NoSuratJalan] = @pkNoSuratJalan; SELECT [NoSuratJalan], [TglSuratJalan], [KodeDestinasi], [KodePerjalanan], [KodeAgenPembuat], [KodeAgenPenerima], [Catatan], [StatusKonfirmasiKenek], [StatusKonfirmasi], [CB], [CO], [MB], [MO] FROM [Process_SuratJalan] WHERE [NoSuratJalan] = @ppkNoSuratJalan;"
    ''' <summary>
    ''' The SELECT runs before the UPDATE, so Rows receives the values as they were before the
    ''' change. {1} is the caller's raw SET list, such as StatusKonfirmasi = 'Y'.
    ''' </summary>
    Private FProcess_SuratJalanUF As String = "SELECT [NoSuratJalan], [TglSuratJalan], [KodeDestinasi], [KodePerjalanan], [KodeAgenPembuat], [KodeAgenPenerima], [Catatan], [StatusKonfirmasiKenek], [StatusKonfirmasi], [CB], [CO], [MB], [MO] FROM [Process_SuratJalan] WHERE {0}; UPDATE [Process_SuratJalan] SET {1} WHERE {0};"

#End Region
    ''' <summary>
    ''' Nothing in standalone mode. Every method tests it to choose its path: when set, commands run
    ''' on its SqlCmd, and BulkInsert uses its SqlCon and SqlTrn.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Standalone mode: each call opens and closes its own connection, so calls never share a
    ''' transaction.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Shared mode: only the reference is stored, and ConnectionString stays empty because every
    ''' method checks SqlTransObj before it would read the connection string.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)

        SqlTransObj = pSqlTransaction

    End Sub

    ''' <summary>
    ''' Loads the whole table into Rows. This shows the pattern every method repeats: set up the
    ''' command, execute it, read the rows, then clean up and record the result.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        ' On the standalone path, the connection is opened before the Try, so a failure to open it
        ' is thrown to the caller instead of being reported as FAILED.
        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FProcess_SuratJalanSA
            Cmd.Connection.Open()
        Else
            ' The shared SqlCmd keeps whatever text, timeout and parameters the previous call
            ' left, so all three are set again on every call.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_SuratJalanSA
        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Removes parameters left by an earlier keyed call on the same shared command, so
                ' this batch carries only its own parameters.
                SqlTransObj.SqlCmd.Parameters.Clear()
                ' No CommandBehavior is passed here, so closing the reader leaves the
                ' transaction's connection open for the caller's next command.
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(Dr)

            ' The reader must be closed before the shared connection can run another command,
            ' because a SqlConnection allows only one open reader unless MARS is enabled.
            Dr.Close()
            Dr = Nothing

            ' Read methods report EMPTY when nothing matched, while the write methods below report
            ' SUCCESS even when no row was affected.
            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        ' Only the standalone path closes and disposes the command; the shared command and its
        ' connection belong to the SqlTrans object and stay open.
        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result
    End Function

    ''' <summary>
    ''' Same flow as GetData, with the key passed as a VarChar parameter instead of being spliced
    ''' into the SQL, so quotes in the key need no escaping.
    ''' </summary>
    Public Function GetDataByKey(ByVal pNoSuratJalan As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FProcess_SuratJalanSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_SuratJalanSK
        End If

        Try

            If (SqlTransObj Is Nothing) Then

                ' The standalone command is new, so this is its only parameter and index 0 refers
                ' to it.
                Cmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pNoSuratJalan

                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoSuratJalan

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(Dr)

            Dr.Close()
            Dr = Nothing

            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function
    ''' <summary>
    ''' Same flow as GetData, but the WHERE clause is the caller's raw text, so quoting and escaping
    ''' values is the caller's job.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = String.Format(FProcess_SuratJalanSAF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_SuratJalanSAF, Filter)
        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(Dr)

            Dr.Close()
            Dr = Nothing

            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result
    End Function
    ''' <summary>
    ''' Like GetDataFilter, but caps the row count. A NumberOfRows of 0 returns no rows and yields
    ''' EMPTY; a negative count makes SQL Server raise an error, which is reported as FAILED.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            ' The argument order matches the placeholders: Filter fills {0} and NumberOfRows fills
            ' {1}.
            Cmd.CommandText = String.Format(FProcess_SuratJalanSAFTOPN, Filter, NumberOfRows)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_SuratJalanSAFTOPN, Filter, NumberOfRows)
        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(Dr)

            Dr.Close()
            Dr = Nothing

            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result
    End Function
    ''' <summary>
    ''' Key of the row chosen by BeginUpdate. Update does nothing while it is Nothing or empty, and
    ''' after a successful update it moves to the row's new key.
    ''' </summary>
    Private pkNoSuratJalan As String = Nothing
    ''' <summary>
    ''' The parameters are typed Object so a caller can pass Nothing to store SQL NULL in any
    ''' column. Any server error in the batch is caught and returned as FAILED with the server's
    ''' message.
    ''' </summary>
    Public Function Insert(pNoSuratJalan As Object, pTglSuratJalan As Object, pKodeDestinasi As Object, pKodePerjalanan As Object, pKodeAgenPembuat As Object, pKodeAgenPenerima As Object, pCatatan As Object, pStatusKonfirmasiKenek As Object, pStatusKonfirmasi As Object, pCB As Object, pCO As Object, pMB As Object, pMO As Object) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FProcess_SuratJalanI
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_SuratJalanI
        End If

        Try

            If (SqlTransObj Is Nothing) Then

                Cmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                ' IIf evaluates both branches, which is harmless here because both are plain
                ' values. The order of the Add calls fixes the indexes 0 to 12 used by
                ' Parameters(n), so inserting a parameter in the middle shifts every later index.
                Cmd.Parameters(0).Value = IIf(pNoSuratJalan Is Nothing, DBNull.Value, pNoSuratJalan)
                Cmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
                Cmd.Parameters(1).Value = IIf(pTglSuratJalan Is Nothing, DBNull.Value, pTglSuratJalan)
                Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                Cmd.Parameters.Add("@pKodeAgenPembuat", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = IIf(pKodeAgenPembuat Is Nothing, DBNull.Value, pKodeAgenPembuat)
                Cmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                Cmd.Parameters(5).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
                Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                Cmd.Parameters.Add("@pStatusKonfirmasiKenek", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(pStatusKonfirmasiKenek Is Nothing, DBNull.Value, pStatusKonfirmasiKenek)
                Cmd.Parameters.Add("@pStatusKonfirmasi", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(pStatusKonfirmasi Is Nothing, DBNull.Value, pStatusKonfirmasi)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(10).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(12).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)


                ' The batch's only result set is the read-back SELECT, so AssignResult fills Rows
                ' with the newly inserted row.
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                ' The shared command is cleared and rebuilt with the same order, so the indexes 0
                ' to 12 mean the same parameters as on the standalone path.
                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pNoSuratJalan Is Nothing, DBNull.Value, pNoSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTglSuratJalan Is Nothing, DBNull.Value, pTglSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPembuat", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pKodeAgenPembuat Is Nothing, DBNull.Value, pKodeAgenPembuat)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatusKonfirmasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pStatusKonfirmasiKenek Is Nothing, DBNull.Value, pStatusKonfirmasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatusKonfirmasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pStatusKonfirmasi Is Nothing, DBNull.Value, pStatusKonfirmasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)


                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(Dr)

            Dr.Close()
            Dr = Nothing

            ' SUCCESS means the batch ran; IsHasResult, set above, tells whether the read-back
            ' actually found the row.
            Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Rows ends up holding the row as it was before removal, or nothing when the key matched no
    ''' row. The result is SUCCESS in both cases, so check IsHasResult or RowCount to learn whether
    ''' a row was removed.
    ''' </summary>
    Public Function DeleteByKey(ByVal pNoSuratJalan As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FProcess_SuratJalanD
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_SuratJalanD
        End If

        Try

            If (SqlTransObj Is Nothing) Then

                Cmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pNoSuratJalan

                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoSuratJalan

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(Dr)

            Dr.Close()
            Dr = Nothing

            ' No EMPTY case here, unlike the read methods.
            Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Like DeleteByKey, but the raw filter selects the rows, and Rows receives every row that
    ''' matched it before deletion.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            ' A single {0} placeholder is used twice in the template, so one Format argument fills
            ' both the SELECT and the DELETE condition.
            Cmd.CommandText = String.Format(FProcess_SuratJalanDF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_SuratJalanDF, Filter)
        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(Dr)

            Dr.Close()
            Dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result
    End Function
    ''' <summary>
    ''' Removes every row of the table in one statement. Because the statement returns nothing, Rows
    ''' is left empty and IsHasResult is False.
    ''' </summary>
    Public Function Truncate() As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FProcess_SuratJalanT
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_SuratJalanT
        End If

        Try

            If (SqlTransObj Is Nothing) Then
                ' ExecuteReader is used even though no rows come back, so this method follows the
                ' same reader-and-cleanup path as the others.
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(Dr)

            Dr.Close()
            Dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' First step of a keyed update. It loads the stored row into UpdateRow for the caller to edit
    ''' and clears Rows without filling it.
    ''' </summary>
    Public Function BeginUpdate(ByVal pNoSuratJalan As String) As ExecutionResult

        ' The key is stored before the lookup, so even when no row is found or the query fails, a
        ' later Update still targets this key.
        pkNoSuratJalan = pNoSuratJalan
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FProcess_SuratJalanSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_SuratJalanSK
        End If

        Try

            If (SqlTransObj Is Nothing) Then

                Cmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pNoSuratJalan

                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoSuratJalan

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' UpdateRow is replaced before reading, so when nothing matches, the result stays
            ' EMPTY and UpdateRow is a blank new row.
            Rows.Clear()
            UpdateRow = New Process_SuratJalanRow
            Result.Result = RESULTTYPE.EMPTY

            ' A key lookup is expected to return at most one row; if several came back, the last
            ' one read would be the one left in UpdateRow.
            Do While Dr.Read()

                ' The key column is assigned without a DBNull check, unlike the other twelve,
                ' because a NULL key would not match the WHERE clause anyway.
                UpdateRow.NoSuratJalan = Dr(0)
                UpdateRow.TglSuratJalan = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
                UpdateRow.KodeDestinasi = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
                UpdateRow.KodePerjalanan = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
                UpdateRow.KodeAgenPembuat = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
                UpdateRow.KodeAgenPenerima = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
                UpdateRow.Catatan = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
                UpdateRow.StatusKonfirmasiKenek = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
                UpdateRow.StatusKonfirmasi = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
                UpdateRow.CB = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
                UpdateRow.CO = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
                UpdateRow.MB = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
                UpdateRow.MO = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
                ' Set inside the loop, so SUCCESS replaces EMPTY only when at least one row was
                ' read.
                Result.Result = RESULTTYPE.SUCCESS

            Loop

            Dr.Close()
            Dr = Nothing

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Writes all thirteen UpdateRow fields to the row picked by pkNoSuratJalan, so fields the
    ''' caller did not change are written back with the values BeginUpdate loaded.
    ''' </summary>
    Public Function Update() As ExecutionResult

        ' In Visual Basic, comparing a String to Nothing with = is True for both Nothing and "",
        ' so either key returns a new ExecutionResult without touching the database or
        ' LastExecutionResult.
        If pkNoSuratJalan = Nothing Then
            Return New ExecutionResult
        End If

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FProcess_SuratJalanU
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_SuratJalanU
        End If

        Try

            If (SqlTransObj Is Nothing) Then
                ' Only the standalone path reloads Rows with the row under the old key, over a
                ' separate connection, before updating. That call also overwrites
                ' LastExecutionResult, which is set again at the end of this method.
                GetDataByKey(pkNoSuratJalan)

                ' Index 0 is the old key used in the WHERE clause, and index 1 below is the new
                ' key value; the data columns follow at indexes 2 to 13.
                Cmd.Parameters.Add("@pkNoSuratJalan", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pkNoSuratJalan
                Cmd.Parameters.Add("@ppkNoSuratJalan", SqlDbType.VarChar)
                ' The new key is passed without the DBNull mapping the other columns get.
                Cmd.Parameters(1).Value = UpdateRow.NoSuratJalan
                Cmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
                Cmd.Parameters(2).Value = IIf(UpdateRow.TglSuratJalan Is Nothing, DBNull.Value, UpdateRow.TglSuratJalan)
                Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = IIf(UpdateRow.KodePerjalanan Is Nothing, DBNull.Value, UpdateRow.KodePerjalanan)
                Cmd.Parameters.Add("@pKodeAgenPembuat", SqlDbType.VarChar)
                Cmd.Parameters(5).Value = IIf(UpdateRow.KodeAgenPembuat Is Nothing, DBNull.Value, UpdateRow.KodeAgenPembuat)
                Cmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerima)
                Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                Cmd.Parameters.Add("@pStatusKonfirmasiKenek", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(UpdateRow.StatusKonfirmasiKenek Is Nothing, DBNull.Value, UpdateRow.StatusKonfirmasiKenek)
                Cmd.Parameters.Add("@pStatusKonfirmasi", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(UpdateRow.StatusKonfirmasi Is Nothing, DBNull.Value, UpdateRow.StatusKonfirmasi)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(11).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(12).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(13).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)


                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pkNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkNoSuratJalan
                SqlTransObj.SqlCmd.Parameters.Add("@ppkNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.NoSuratJalan
                SqlTransObj.SqlCmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.TglSuratJalan Is Nothing, DBNull.Value, UpdateRow.TglSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.KodePerjalanan Is Nothing, DBNull.Value, UpdateRow.KodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPembuat", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.KodeAgenPembuat Is Nothing, DBNull.Value, UpdateRow.KodeAgenPembuat)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatusKonfirmasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.StatusKonfirmasiKenek Is Nothing, DBNull.Value, UpdateRow.StatusKonfirmasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatusKonfirmasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.StatusKonfirmasi Is Nothing, DBNull.Value, UpdateRow.StatusKonfirmasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)


                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' AssignResult reads the trailing SELECT on the new key, so after the update Rows
            ' holds the row as it is now stored.
            Result.IsHasResult = AssignResult(Dr)

            Dr.Close()
            Dr = Nothing
            ' Example: BeginUpdate("A"), then set UpdateRow.NoSuratJalan to "B" and call Update.
            ' The batch updates WHERE NoSuratJalan = 'A', sets the key to "B", reads back "B", and
            ' pkNoSuratJalan becomes "B", so a second Update still hits the same row.
            pkNoSuratJalan = UpdateRow.NoSuratJalan

            Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Changes every row matching the raw filter using the raw SET text, and returns the matching
    ''' rows as they were before the change. Both strings go into the SQL unescaped.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            ' Filter fills {0}, which both the SELECT and the UPDATE reuse, and SetValues fills
            ' {1}.
            Cmd.CommandText = String.Format(FProcess_SuratJalanUF, Filter, SetValues)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_SuratJalanUF, Filter, SetValues)
        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(Dr)

            Dr.Close()
            Dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Sends all rows queued in InsertRow to the table in one SqlBulkCopy operation instead of one
    ''' INSERT per row. It does not touch Rows.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult

        Dim Result As New ExecutionResult

        Try
            ' The columns are added without types, so they default to String, and SqlBulkCopy
            ' converts each value to the destination column's type when it writes.
            Dim TempTable As New DataTable("Process_SuratJalan")

            TempTable.Columns.Add("NoSuratJalan")
            TempTable.Columns.Add("TglSuratJalan")
            TempTable.Columns.Add("KodeDestinasi")
            TempTable.Columns.Add("KodePerjalanan")
            TempTable.Columns.Add("KodeAgenPembuat")
            TempTable.Columns.Add("KodeAgenPenerima")
            TempTable.Columns.Add("Catatan")
            TempTable.Columns.Add("StatusKonfirmasiKenek")
            TempTable.Columns.Add("StatusKonfirmasi")
            TempTable.Columns.Add("CB")
            TempTable.Columns.Add("CO")
            TempTable.Columns.Add("MB")
            TempTable.Columns.Add("MO")

            ' With no column mappings, SqlBulkCopy matches columns by position, so each RowArray
            ' must give its values in the order declared above, which is also the table's column
            ' order.
            Dim r As Process_SuratJalanRow
            For Each r In InsertRow
                TempTable.Rows.Add(r.RowArray)
            Next

            ' On the standalone path, the Using blocks close the connection and dispose the copier
            ' even when WriteToServer throws.
            If (SqlTransObj Is Nothing) Then
                Using sqlConnection As SqlConnection = New SqlConnection(ConnectionString)
                    sqlConnection.Open()
                    Using s As SqlBulkCopy = New SqlBulkCopy(sqlConnection)
                        s.DestinationTableName = "Process_SuratJalan"
                        s.WriteToServer(TempTable)
                    End Using
                    TempTable.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                End Using

            Else
                ' Passing SqlCon and SqlTrn runs the copy on the caller's connection inside the
                ' caller's transaction.
                Using s As SqlBulkCopy = New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    s.DestinationTableName = "Process_SuratJalan"
                    s.WriteToServer(TempTable)
                End Using
                TempTable.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
            End If
            ' This line runs only after the copy succeeds, so on failure the queued rows stay in
            ' InsertRow for a retry, and on success they are cleared so the next call does not
            ' send them again.
            InsertRow.Clear()

        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Returns True when a row with this key already exists. As a side effect it replaces Rows and
    ''' LastExecutionResult through GetDataByKey.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pNoSuratJalan As String) As Boolean
        Try

            Dim KeyResult As ExecutionResult = GetDataByKey(pNoSuratJalan)

            ' A query error inside GetDataByKey is reported in its result rather than thrown, so
            ' this returns False instead of raising. Only a failure to open the connection reaches
            ' the rethrow below.
            If KeyResult.IsHasResult Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fills Rows from any reader whose first thirteen columns follow the SELECT order used above.
    ''' It returns True when at least one row was read.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        ' Clearing first means each call replaces the earlier rows, so Rows never mixes results
        ' from two calls.
        Rows.Clear()
        Do While Dr.Read()
            Dim row As New Process_SuratJalanRow
            ' The key is read without a DBNull check, and the remaining columns turn DBNull into
            ' Nothing. A NULL key in the data would therefore fail here, and the calling method
            ' would report FAILED.
            row.NoSuratJalan = Dr(0)
            row.TglSuratJalan = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            row.KodeDestinasi = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
            row.KodePerjalanan = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            row.KodeAgenPembuat = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            row.KodeAgenPenerima = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
            row.Catatan = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
            row.StatusKonfirmasiKenek = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            row.StatusKonfirmasi = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            row.CB = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            row.CO = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
            row.MB = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
            row.MO = IIf(Dr.IsDBNull(12), Nothing, Dr(12))

            Rows.Add(row)

        Loop

        ' For example, a read-back that finds one inserted row returns True, while a Truncate
        ' batch with no result set returns False.
        If Rows.Count > 0 Then
            Return True
        End If
        Return False

    End Function

End Class
