Imports System.Data.SqlClient

''' <summary>
''' Wraps the Process_DriverReport table. Each public data method builds one SQL batch from the
''' templates below and runs it, either on a new connection per call or on the shared command of a
''' SqlTrans object. Returned rows go into Rows through AssignResult, and the outcome is stored in
''' LastExecutionResult. Editing takes two steps: BeginUpdate loads one row into UpdateRow and
''' remembers its key, the caller changes UpdateRow, and Update writes it back.
''' </summary>
Public Class Process_DriverReport
    ''' <summary>
    ''' Pairs each column name with the spaced header used by Process_DriverReportDataTable.
    ''' PrepareNewColName clears and refills it on every read of that property, so it never grows
    ''' across calls.
    ''' </summary>
    Dim SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' When the second constructor sets it, every method runs on its SqlCmd (BulkInsert uses its
    ''' SqlCon and SqlTrn) and leaves connection and transaction open for the owner. When it is
    ''' Nothing, each call opens and closes its own SqlConnection built from ConnectionString.
    ''' </summary>
    Dim SqlTransObj As SqlTrans
    Private pkKodeLaporan As String = Nothing
    ''' <summary>
    ''' Every SELECT in these templates lists the same 17 columns in the same order. AssignResult
    ''' and BeginUpdate read them by ordinal, so a column must be added or moved in all templates
    ''' together.
    ''' </summary>
    Dim FProcess_DriverReportSA As String = "SELECT [KodeLaporan], [TanggalLaporan], [KodeKaryawan], [KodePerjalanan], [UraianLaporan], [Lintang], [Bujur], [AlamatByGps], [StatusLaporan], [Teratasi], [TipeMasalah], [Image1], [Image2], [CB], [CO], [MB], [MO] FROM [Process_DriverReport];"
    ''' <summary>
    ''' String.Format puts the caller's filter text in place of {0} exactly as given, so the filter
    ''' must be a complete SQL condition with its own quoting, e.g. "[KodeKaryawan] = 'K01'".
    ''' </summary>
    Dim FProcess_DriverReportSAF As String = "SELECT [KodeLaporan], [TanggalLaporan], [KodeKaryawan], [KodePerjalanan], [UraianLaporan], [Lintang], [Bujur], [AlamatByGps], [StatusLaporan], [Teratasi], [TipeMasalah], [Image1], [Image2], [CB], [CO], [MB], [MO] FROM [Process_DriverReport] WHERE {0};"
    ''' <summary>
    ''' {0} takes the filter and {1} the row count, and GetDataFilterTopN passes them in that order:
    ''' Filter "1=1" with 5 gives SELECT TOP 5 ... WHERE 1=1;.
    ''' </summary>
    Dim FProcess_DriverReportSAFTOPN As String = "SELECT TOP {1} [KodeLaporan], [TanggalLaporan], [KodeKaryawan], [KodePerjalanan], [UraianLaporan], [Lintang], [Bujur], [AlamatByGps], [StatusLaporan], [Teratasi], [TipeMasalah], [Image1], [Image2], [CB], [CO], [MB], [MO] FROM [Process_DriverReport] WHERE {0};"
    Dim FProcess_DriverReportSK As String = "SELECT [KodeLaporan], [TanggalLaporan], [KodeKaryawan], [KodePerjalanan], [UraianLaporan], [Lintang], [Bujur], [AlamatByGps], [StatusLaporan], [Teratasi], [TipeMasalah], [Image1], [Image2], [CB], [CO], [MB], [MO] FROM [Process_DriverReport] WHERE [KodeLaporan] = @pKodeLaporan;"
    ''' <summary>
    ''' The trailing SELECT by the same key returns the row as stored, so after Insert, Rows holds
    ''' the inserted record as read back from the server.
    ''' </summary>
    Dim FProcess_DriverReportI As String = "INSERT INTO [Process_DriverReport] ([KodeLaporan], [TanggalLaporan], [KodeKaryawan], [KodePerjalanan], [UraianLaporan], [Lintang], [Bujur], [AlamatByGps], [StatusLaporan], [Teratasi], [TipeMasalah], [Image1], [Image2], [CB], [CO], [MB], [MO]) VALUES (@pKodeLaporan, @pTanggalLaporan, @pKodeKaryawan, @pKodePerjalanan, @pUraianLaporan, @pLintang, @pBujur, @pAlamatByGps, @pStatusLaporan, @pTeratasi, @pTipeMasalah, @pImage1, @pImage2, @pCB, @pCO, @pMB, @pMO); SELECT [KodeLaporan], [TanggalLaporan], [KodeKaryawan], [KodePerjalanan], [UraianLaporan], [Lintang], [Bujur], [AlamatByGps], [StatusLaporan], [Teratasi], [TipeMasalah], [Image1], [Image2], [CB], [CO], [MB], [MO] FROM [Process_DriverReport] WHERE [KodeLaporan] = @pKodeLaporan;"
    ''' <summary>
    ''' The SELECT runs before the DELETE in the same batch, so the reader returns the rows as they
    ''' were just before removal and Rows ends up holding what was deleted.
    ''' </summary>
    Dim FProcess_DriverReportD As String = "SELECT [KodeLaporan], [TanggalLaporan], [KodeKaryawan], [KodePerjalanan], [UraianLaporan], [Lintang], [Bujur], [AlamatByGps], [StatusLaporan], [Teratasi], [TipeMasalah], [Image1], [Image2], [CB], [CO], [MB], [MO] FROM [Process_DriverReport] WHERE [KodeLaporan] = @pKodeLaporan; DELETE FROM [Process_DriverReport] WHERE [KodeLaporan] = @pKodeLaporan;"
    ''' <summary>
    ''' {0} appears twice, so the SELECT and the DELETE use identical filter text.
    ''' </summary>
    Dim FProcess_DriverReportDF As String = "SELECT [KodeLaporan], [TanggalLaporan], [KodeKaryawan], [KodePerjalanan], [UraianLaporan], [Lintang], [Bujur], [AlamatByGps], [StatusLaporan], [Teratasi], [TipeMasalah], [Image1], [Image2], [CB], [CO], [MB], [MO] FROM [Process_DriverReport] WHERE {0}; DELETE FROM [Process_DriverReport] WHERE {0};"
    ''' <summary>
    ''' Unlike the delete templates, this returns no rows, so nothing reports what was removed.
    ''' </summary>
    Dim FProcess_DriverReportT As String = "TRUNCATE TABLE [Process_DriverReport];"
    Dim FProcess_DriverReportU As String = "UPDATE [Process_DriverReport] SET [KodeLaporan] = @ppkKodeLaporan, [TanggalLaporan] = @pTanggalLaporan, [KodeKaryawan] = @pKodeKaryawan, [KodePerjalanan] = @pKodePerjalanan, [UraianLaporan] = @pUraianLaporan, [Lintang] = @pLintang, [Bujur] = @pBujur, [AlamatByGps] = @pAlamatByGps, [StatusLaporan] = @pStatusLaporan, [Teratasi] = @pTeratasi, [TipeMasalah] = @pTipeMasalah, [Image1] = @pImage1, [Image2] = @pImage2, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [KodeLaporan] = @pkKodeLaporan; SELECT [KodeLaporan], [TanggalLaporan], [KodeKaryawan], [KodePerjalanan], [UraianLaporan], [Lintang], [Bujur], [AlamatByGps], [StatusLaporan], [Teratasi], [TipeMasalah], [Image1], [Image2], [CB], [CO], [MB], [MO] FROM [Process_DriverReport] WHERE [KodeLaporan] = @ppkKodeLaporan;"
    ''' <summary>
    ''' The SELECT comes before the UPDATE, so Rows receives the matching rows with their values
    ''' before the SET text in {1} is applied.
    ''' </summary>
    Dim FProcess_DriverReportUF As String = "SELECT [KodeLaporan], [TanggalLaporan], [KodeKaryawan], [KodePerjalanan], [UraianLaporan], [Lintang], [Bujur], [AlamatByGps], [StatusLaporan], [Teratasi], [TipeMasalah], [Image1], [Image2], [CB], [CO], [MB], [MO] FROM [Process_DriverReport] WHERE {0}; UPDATE [Process_DriverReport] SET {1} WHERE {0};"

    ''' <summary>
    ''' Used only when SqlTransObj is Nothing; it stays empty after the transaction constructor.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the per-call connection path. With CloseConnection, closing
    ''' the reader also closes the connection, so the later explicit Close finds it already closed.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Replaced with the result of every data method. This includes the GetDataByKey call made
    ''' inside Update and the call made by IsKeyAvailable.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Filled by AssignResult, which clears it first, so it reflects only the latest read.
    ''' BeginUpdate clears it without refilling it.
    ''' </summary>
    Public Rows As New List(Of Process_DriverReportRow)
    ''' <summary>
    ''' Working copy for the BeginUpdate/Update pair. BeginUpdate replaces the instance, so a
    ''' reference the caller kept to the old one no longer affects what Update writes.
    ''' </summary>
    Public UpdateRow As New Process_DriverReportRow
    ''' <summary>
    ''' Queue for BulkInsert. Callers add rows, and the list is emptied only after a successful
    ''' copy.
    ''' </summary>
    Public InsertRow As New List(Of Process_DriverReportRow)
    Public ReadOnly Property Row() As Process_DriverReportRow
        Get
            ' Needs at least one loaded row; on an empty Rows the list indexer throws
            ' ArgumentOutOfRangeException.
            Return Rows(0)
        End Get
    End Property
    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new typed DataTable from Rows on every read, so edits made to the returned table do
    ''' not flow back into Rows.
    ''' </summary>
    Public ReadOnly Property Process_DriverReportDataTable() As DataTable
        Get
            Dim Tbl As New DataTable("Process_DriverReport")
            Tbl.Columns.Add("KodeLaporan", GetType(String))
            Tbl.Columns.Add("TanggalLaporan", GetType(Date))
            Tbl.Columns.Add("KodeKaryawan", GetType(String))
            Tbl.Columns.Add("KodePerjalanan", GetType(String))
            Tbl.Columns.Add("UraianLaporan", GetType(String))
            Tbl.Columns.Add("Lintang", GetType(String))
            Tbl.Columns.Add("Bujur", GetType(String))
            Tbl.Columns.Add("AlamatByGps", GetType(String))
            Tbl.Columns.Add("StatusLaporan", GetType(String))
            Tbl.Columns.Add("Teratasi", GetType(String))
            Tbl.Columns.Add("TipeMasalah", GetType(String))
            Tbl.Columns.Add("Image1", GetType(String))
            Tbl.Columns.Add("Image2", GetType(String))
            Tbl.Columns.Add("CB", GetType(String))
            Tbl.Columns.Add("CO", GetType(Date))
            Tbl.Columns.Add("MB", GetType(String))
            Tbl.Columns.Add("MO", GetType(Date))
            For Each r As Process_DriverReportRow In Rows
                ' The array order must match the Columns.Add order above, because Rows.Add assigns
                ' values by position.
                Dim tmp0() As Object = {r.KodeLaporan, r.TanggalLaporan, r.KodeKaryawan, r.KodePerjalanan, r.UraianLaporan, r.Lintang, r.Bujur, r.AlamatByGps, r.StatusLaporan, r.Teratasi, r.TipeMasalah, r.Image1, r.Image2, r.CB, r.CO, r.MB, r.MO}
                Tbl.Rows.Add(tmp0)
            Next
            ' Refreshes the name pairs just before passing them, with the table, to
            ' ReplaceColumnName; the caller receives whatever that call returns.
            PrepareNewColName()
            Return ReplaceColumnName(Tbl, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Refills SubColNameList with one pair per table column in declaration order. Each pair holds
    ''' the raw column name followed by its display text.
    ''' </summary>
    Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodeLaporan", "Kode Laporan"))
        SubColNameList.Add(New SubsColName("TanggalLaporan", "Tanggal Laporan"))
        SubColNameList.Add(New SubsColName("KodeKaryawan", "Kode Karyawan"))
        SubColNameList.Add(New SubsColName("KodePerjalanan", "Kode Perjalanan"))
        SubColNameList.Add(New SubsColName("UraianLaporan", "Uraian Laporan"))
        SubColNameList.Add(New SubsColName("Lintang", "Lintang"))
        SubColNameList.Add(New SubsColName("Bujur", "Bujur"))
        SubColNameList.Add(New SubsColName("AlamatByGps", "Alamat By Gps"))
        SubColNameList.Add(New SubsColName("StatusLaporan", "Status Laporan"))
        SubColNameList.Add(New SubsColName("Teratasi", "Teratasi"))
        SubColNameList.Add(New SubsColName("TipeMasalah", "Tipe Masalah"))
        SubColNameList.Add(New SubsColName("Image1", "Image1"))
        SubColNameList.Add(New SubsColName("Image2", "Image2"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub

    ''' <summary>
    ''' Per-call connection mode: each method opens its own connection from this string and closes
    ''' it before returning.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode: every command shares the SqlTrans object's command, connection and
    ''' transaction. This class never commits or rolls back, so that stays with the object's owner.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Reads the whole table into Rows. The result is EMPTY when no rows come back, SUCCESS
    ''' otherwise, and FAILED with the exception message for any error raised inside the Try.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        ' The command is set up and the connection opened outside the Try, so a failure to open
        ' propagates to the caller instead of becoming a FAILED result; the same holds for every
        ' query method here.
        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FProcess_DriverReportSA
            Cmd.Connection.Open()
        Else
            ' In transaction mode only the shared command's type, timeout and text are changed;
            ' its connection and transaction stay as the SqlTrans object set them.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DriverReportSA
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command keeps the parameters of whatever ran on it last, so they are
                ' cleared first; otherwise stale parameters would be sent with this text.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' AssignResult clears and refills Rows from the reader and reports whether any row
            ' arrived.
            Result.IsHasResult = AssignResult(Dr)
            ' A connection cannot run another command while a reader is open on it. That matters
            ' most on the shared transaction connection, which the next call reuses.
            Dr.Close()
            Dr = Nothing

            ' Here Rows.Count matches IsHasResult: an empty table gives 0 rows and EMPTY, and 1 or
            ' more rows give SUCCESS.
            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' Closing the reader on failure frees the transaction connection for later calls. With
            ' CloseConnection it also closes the per-call connection.
            If (Dr IsNot Nothing) Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        ' Only a connection this method opened is closed; the transaction's connection stays open
        ' for later calls.
        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result
    End Function

    ''' <summary>
    ''' Loads the row whose KodeLaporan equals the argument into Rows, giving EMPTY when no such row
    ''' exists. IsKeyAvailable and Update also rely on it.
    ''' </summary>
    Public Function GetDataByKey(ByVal pKodeLaporan As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FProcess_DriverReportSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DriverReportSK
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                ' The key is sent as a VarChar parameter, not spliced into the SQL text as the
                ' filter methods do with their filter.
                Cmd.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeLaporan
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeLaporan
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If (Dr IsNot Nothing) Then Dr.Close()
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
    ''' Works like GetData but places the caller's condition after WHERE. The filter is inserted
    ''' as-is, so values inside it need their own SQL quoting.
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
            ' Example: Filter "[StatusLaporan] = 'X'" produces SELECT ... FROM
            ' [Process_DriverReport] WHERE [StatusLaporan] = 'X';. An empty filter leaves nothing
            ' after WHERE, so the server rejects the text and the result is FAILED.
            Cmd.CommandText = String.Format(FProcess_DriverReportSAF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DriverReportSAF, Filter)
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' This text has no parameters, but the shared command is still cleared so earlier
                ' ones are not sent along.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If (Dr IsNot Nothing) Then Dr.Close()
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
    ''' Same as GetDataFilter with SELECT TOP NumberOfRows. Unless the filter text ends with an
    ''' ORDER BY, the server chooses which matching rows are returned.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, NumberOfRows As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            ' NumberOfRows is written into the text as a plain integer. 0 returns no rows and so
            ' gives EMPTY, while a negative count is rejected by the server and gives FAILED.
            Cmd.CommandText = String.Format(FProcess_DriverReportSAFTOPN, Filter, NumberOfRows)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DriverReportSAFTOPN, Filter, NumberOfRows)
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

            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If (Dr IsNot Nothing) Then Dr.Close()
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
    ''' Inserts one row from 17 loosely typed values and reads it back into Rows. Any argument left
    ''' as Nothing is sent as DBNull. The database decides whether a null or duplicate key is
    ''' accepted, and a refusal ends as FAILED.
    ''' </summary>
    Public Function Insert(ByVal pKodeLaporan As Object, ByVal pTanggalLaporan As Object, ByVal pKodeKaryawan As Object, ByVal pKodePerjalanan As Object, ByVal pUraianLaporan As Object, ByVal pLintang As Object, ByVal pBujur As Object, ByVal pAlamatByGps As Object, ByVal pStatusLaporan As Object, ByVal pTeratasi As Object, ByVal pTipeMasalah As Object, ByVal pImage1 As Object, ByVal pImage2 As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FProcess_DriverReportI
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DriverReportI
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                Cmd.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                ' Nothing is turned into DBNull.Value because a parameter whose Value is Nothing
                ' counts as not supplied, and the batch would fail.
                Cmd.Parameters(0).Value = IIf(pKodeLaporan Is Nothing, DBNull.Value, pKodeLaporan)
                ' Parameter indexes 0 to 16 follow the order of the Add calls, so each Value line
                ' must stay directly after its own Add.
                Cmd.Parameters.Add("@pTanggalLaporan", SqlDbType.DateTime)
                Cmd.Parameters(1).Value = IIf(pTanggalLaporan Is Nothing, DBNull.Value, pTanggalLaporan)
                Cmd.Parameters.Add("@pKodeKaryawan", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(pKodeKaryawan Is Nothing, DBNull.Value, pKodeKaryawan)
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                Cmd.Parameters.Add("@pUraianLaporan", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = IIf(pUraianLaporan Is Nothing, DBNull.Value, pUraianLaporan)
                Cmd.Parameters.Add("@pLintang", SqlDbType.VarChar)
                Cmd.Parameters(5).Value = IIf(pLintang Is Nothing, DBNull.Value, pLintang)
                Cmd.Parameters.Add("@pBujur", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(pBujur Is Nothing, DBNull.Value, pBujur)
                Cmd.Parameters.Add("@pAlamatByGps", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(pAlamatByGps Is Nothing, DBNull.Value, pAlamatByGps)
                Cmd.Parameters.Add("@pStatusLaporan", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(pStatusLaporan Is Nothing, DBNull.Value, pStatusLaporan)
                Cmd.Parameters.Add("@pTeratasi", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(pTeratasi Is Nothing, DBNull.Value, pTeratasi)
                Cmd.Parameters.Add("@pTipeMasalah", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(pTipeMasalah Is Nothing, DBNull.Value, pTipeMasalah)
                Cmd.Parameters.Add("@pImage1", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = IIf(pImage1 Is Nothing, DBNull.Value, pImage1)
                Cmd.Parameters.Add("@pImage2", SqlDbType.VarChar)
                Cmd.Parameters(12).Value = IIf(pImage2 Is Nothing, DBNull.Value, pImage2)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(14).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(15).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(16).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command is cleared and then receives the same 17 parameters, in the
                ' same order, as the per-call branch.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeLaporan Is Nothing, DBNull.Value, pKodeLaporan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalLaporan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTanggalLaporan Is Nothing, DBNull.Value, pTanggalLaporan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKaryawan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodeKaryawan Is Nothing, DBNull.Value, pKodeKaryawan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pUraianLaporan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pUraianLaporan Is Nothing, DBNull.Value, pUraianLaporan)
                SqlTransObj.SqlCmd.Parameters.Add("@pLintang", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pLintang Is Nothing, DBNull.Value, pLintang)
                SqlTransObj.SqlCmd.Parameters.Add("@pBujur", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pBujur Is Nothing, DBNull.Value, pBujur)
                SqlTransObj.SqlCmd.Parameters.Add("@pAlamatByGps", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pAlamatByGps Is Nothing, DBNull.Value, pAlamatByGps)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatusLaporan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pStatusLaporan Is Nothing, DBNull.Value, pStatusLaporan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTeratasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pTeratasi Is Nothing, DBNull.Value, pTeratasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeMasalah", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pTipeMasalah Is Nothing, DBNull.Value, pTipeMasalah)
                SqlTransObj.SqlCmd.Parameters.Add("@pImage1", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pImage1 Is Nothing, DBNull.Value, pImage1)
                SqlTransObj.SqlCmd.Parameters.Add("@pImage2", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pImage2 Is Nothing, DBNull.Value, pImage2)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' SUCCESS is set whenever the batch runs, whatever the follow-up SELECT returns;
            ' IsHasResult shows whether it found the row.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If (Dr IsNot Nothing) Then Dr.Close()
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
    ''' Deletes by key and leaves the removed row, if any, in Rows. The result is SUCCESS even when
    ''' the key does not exist; in that case IsHasResult is False and Rows is empty.
    ''' </summary>
    Public Function DeleteByKey(ByVal pKodeLaporan As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FProcess_DriverReportD
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DriverReportD
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                ' One parameter feeds both statements of the batch, so the SELECT and the DELETE
                ' always see the same key.
                Cmd.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeLaporan
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeLaporan
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If (Dr IsNot Nothing) Then Dr.Close()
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
    ''' Deletes every row matching the filter text and returns those rows in Rows. Example: Filter
    ''' "1=1" selects and then removes the whole table.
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
            Cmd.CommandText = String.Format(FProcess_DriverReportDF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DriverReportDF, Filter)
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
            If (Dr IsNot Nothing) Then Dr.Close()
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
    ''' TRUNCATE returns no result set, so AssignResult reads nothing: Rows is emptied and
    ''' IsHasResult is False even on SUCCESS.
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
            Cmd.CommandText = FProcess_DriverReportT
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DriverReportT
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
            If (Dr IsNot Nothing) Then Dr.Close()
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
    ''' First half of an edit: loads the row for the key into UpdateRow (not Rows) and remembers the
    ''' key for Update. The result is EMPTY if the key is absent, SUCCESS if found and FAILED on
    ''' error; IsHasResult is not set here.
    ''' </summary>
    Public Function BeginUpdate(ByVal pKodeLaporan As String) As ExecutionResult
        ' Stored before the query runs, so the key is kept even when the lookup finds nothing or
        ' fails, and a following Update still targets it.
        pkKodeLaporan = pKodeLaporan

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FProcess_DriverReportSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DriverReportSK
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                Cmd.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeLaporan
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeLaporan
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows is emptied and left empty; the record exists only in UpdateRow until Update
            ' refills Rows.
            Rows.Clear()
            ' A fresh instance replaces the old one, so when no row matches, UpdateRow holds only
            ' a new row's default values.
            UpdateRow = New Process_DriverReportRow
            Result.Result = RESULTTYPE.EMPTY
            ' If several rows came back, the last one wins, because each pass overwrites the same
            ' UpdateRow.
            While Dr.Read()
                ' Columns 0, 1, 2, 4, 13 and 14 are copied without an IsDBNull check. Update sends
                ' these same columns without a DBNull substitution, and every other column maps
                ' DBNull to Nothing.
                UpdateRow.KodeLaporan = Dr(0)
                UpdateRow.TanggalLaporan = Dr(1)
                UpdateRow.KodeKaryawan = Dr(2)
                UpdateRow.KodePerjalanan = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
                UpdateRow.UraianLaporan = Dr(4)
                UpdateRow.Lintang = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
                UpdateRow.Bujur = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
                UpdateRow.AlamatByGps = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
                UpdateRow.StatusLaporan = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
                UpdateRow.Teratasi = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
                UpdateRow.TipeMasalah = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
                UpdateRow.Image1 = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
                UpdateRow.Image2 = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
                UpdateRow.CB = Dr(13)
                UpdateRow.CO = Dr(14)
                UpdateRow.MB = IIf(Dr.IsDBNull(15), Nothing, Dr(15))
                UpdateRow.MO = IIf(Dr.IsDBNull(16), Nothing, Dr(16))
                Result.Result = RESULTTYPE.SUCCESS
            End While
            Dr.Close()
            Dr = Nothing

        Catch ex As Exception
            If (Dr IsNot Nothing) Then Dr.Close()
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
    ''' Second half of an edit: writes UpdateRow to the row captured by BeginUpdate, reloads that
    ''' row into Rows, and makes its possibly new key the one later calls use.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' Without a prior BeginUpdate there is no key, so a new, untouched ExecutionResult is
        ' returned and LastExecutionResult keeps its old value. VB's = treats Nothing and "" as
        ' equal, so an empty key also stops here.
        If (pkKodeLaporan = Nothing) Then Return New ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FProcess_DriverReportU
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DriverReportU
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                ' On the per-call path only, the row is first read through GetDataByKey on its own
                ' connection. That call replaces Rows and LastExecutionResult, and
                ' LastExecutionResult is replaced again at the end of this method.
                GetDataByKey(pkKodeLaporan)
                ' Index 0 is the old key and index 1 the new key, so every later index is one
                ' higher than in Insert.
                Cmd.Parameters.Add("@pkKodeLaporan", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pkKodeLaporan
                Cmd.Parameters.Add("@ppkKodeLaporan", SqlDbType.VarChar)
                ' Example: after BeginUpdate("A") and UpdateRow.KodeLaporan = "B", @pkKodeLaporan
                ' is "A" and @ppkKodeLaporan is "B". Row A is rewritten as B, and the closing
                ' SELECT reads back B.
                Cmd.Parameters(1).Value = UpdateRow.KodeLaporan
                Cmd.Parameters.Add("@pTanggalLaporan", SqlDbType.DateTime)
                ' Values assigned without IIf are sent as they are; if one holds Nothing, that
                ' parameter counts as not supplied and the batch ends as FAILED.
                Cmd.Parameters(2).Value = UpdateRow.TanggalLaporan
                Cmd.Parameters.Add("@pKodeKaryawan", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = UpdateRow.KodeKaryawan
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = IIf(UpdateRow.KodePerjalanan Is Nothing, DBNull.Value, UpdateRow.KodePerjalanan)
                Cmd.Parameters.Add("@pUraianLaporan", SqlDbType.VarChar)
                Cmd.Parameters(5).Value = UpdateRow.UraianLaporan
                Cmd.Parameters.Add("@pLintang", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(UpdateRow.Lintang Is Nothing, DBNull.Value, UpdateRow.Lintang)
                Cmd.Parameters.Add("@pBujur", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(UpdateRow.Bujur Is Nothing, DBNull.Value, UpdateRow.Bujur)
                Cmd.Parameters.Add("@pAlamatByGps", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(UpdateRow.AlamatByGps Is Nothing, DBNull.Value, UpdateRow.AlamatByGps)
                Cmd.Parameters.Add("@pStatusLaporan", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(UpdateRow.StatusLaporan Is Nothing, DBNull.Value, UpdateRow.StatusLaporan)
                Cmd.Parameters.Add("@pTeratasi", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(UpdateRow.Teratasi Is Nothing, DBNull.Value, UpdateRow.Teratasi)
                Cmd.Parameters.Add("@pTipeMasalah", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = IIf(UpdateRow.TipeMasalah Is Nothing, DBNull.Value, UpdateRow.TipeMasalah)
                Cmd.Parameters.Add("@pImage1", SqlDbType.VarChar)
                Cmd.Parameters(12).Value = IIf(UpdateRow.Image1 Is Nothing, DBNull.Value, UpdateRow.Image1)
                Cmd.Parameters.Add("@pImage2", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = IIf(UpdateRow.Image2 Is Nothing, DBNull.Value, UpdateRow.Image2)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(14).Value = UpdateRow.CB
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(15).Value = UpdateRow.CO
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(16).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(17).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The transaction branch sends the same 18 parameters but does not do the
                ' GetDataByKey read first.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeLaporan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeLaporan
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeLaporan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeLaporan
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalLaporan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.TanggalLaporan
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKaryawan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.KodeKaryawan
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.KodePerjalanan Is Nothing, DBNull.Value, UpdateRow.KodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pUraianLaporan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = UpdateRow.UraianLaporan
                SqlTransObj.SqlCmd.Parameters.Add("@pLintang", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.Lintang Is Nothing, DBNull.Value, UpdateRow.Lintang)
                SqlTransObj.SqlCmd.Parameters.Add("@pBujur", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.Bujur Is Nothing, DBNull.Value, UpdateRow.Bujur)
                SqlTransObj.SqlCmd.Parameters.Add("@pAlamatByGps", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.AlamatByGps Is Nothing, DBNull.Value, UpdateRow.AlamatByGps)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatusLaporan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.StatusLaporan Is Nothing, DBNull.Value, UpdateRow.StatusLaporan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTeratasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.Teratasi Is Nothing, DBNull.Value, UpdateRow.Teratasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeMasalah", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.TipeMasalah Is Nothing, DBNull.Value, UpdateRow.TipeMasalah)
                SqlTransObj.SqlCmd.Parameters.Add("@pImage1", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.Image1 Is Nothing, DBNull.Value, UpdateRow.Image1)
                SqlTransObj.SqlCmd.Parameters.Add("@pImage2", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.Image2 Is Nothing, DBNull.Value, UpdateRow.Image2)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = UpdateRow.CB
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(15).Value = UpdateRow.CO
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows receives the row read back by the new key, so after a successful Update, Row
            ' returns the saved record.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' Moving the remembered key to the saved key lets a further edit followed by Update
            ' find the row again. After a rename, the WHERE would otherwise still look for the old
            ' key. This line runs only if the batch did not throw.
            pkKodeLaporan = UpdateRow.KodeLaporan

            ' SUCCESS is set even if no row matched the old key; IsHasResult only reports whether
            ' the SELECT by the new key found a row.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If (Dr IsNot Nothing) Then Dr.Close()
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
    ''' Applies raw SET text to every row matching the raw filter. Example: Filter "[KodeKaryawan] =
    ''' 'K01'" with SetValues "[StatusLaporan] = 'X'" yields SELECT ... WHERE [KodeKaryawan] =
    ''' 'K01'; UPDATE [Process_DriverReport] SET [StatusLaporan] = 'X' WHERE [KodeKaryawan] =
    ''' 'K01';.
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
            Cmd.CommandText = String.Format(FProcess_DriverReportUF, Filter, SetValues)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DriverReportUF, Filter, SetValues)
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' To see the values after the change, read again, e.g. with GetDataFilter and the same
            ' filter.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If (Dr IsNot Nothing) Then Dr.Close()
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
    ''' Sends every row queued in InsertRow to the table in one SqlBulkCopy operation. It does not
    ''' touch Rows, and on failure InsertRow keeps its rows so the same batch can be sent again.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As New ExecutionResult

        Try
            Dim Tbl As New DataTable("Process_DriverReport")
            ' These columns are added without a type, so DataTable makes each one a String column.
            Tbl.Columns.Add("KodeLaporan")
            Tbl.Columns.Add("TanggalLaporan")
            Tbl.Columns.Add("KodeKaryawan")
            Tbl.Columns.Add("KodePerjalanan")
            Tbl.Columns.Add("UraianLaporan")
            Tbl.Columns.Add("Lintang")
            Tbl.Columns.Add("Bujur")
            Tbl.Columns.Add("AlamatByGps")
            Tbl.Columns.Add("StatusLaporan")
            Tbl.Columns.Add("Teratasi")
            Tbl.Columns.Add("TipeMasalah")
            Tbl.Columns.Add("Image1")
            Tbl.Columns.Add("Image2")
            Tbl.Columns.Add("CB")
            Tbl.Columns.Add("CO")
            Tbl.Columns.Add("MB")
            Tbl.Columns.Add("MO")

            ' An empty InsertRow still sends an empty table and ends as SUCCESS.
            For Each r As Process_DriverReportRow In InsertRow
                ' RowArray must supply values in this same 17-column order, because SqlBulkCopy
                ' without ColumnMappings matches source and destination columns by position.
                Tbl.Rows.Add(r.RowArray)
            Next

            If (SqlTransObj Is Nothing) Then
                Using Cn As New SqlConnection(ConnectionString)
                    Cn.Open()

                    ' Runs on its own connection; the Using blocks dispose the copier and the
                    ' connection even if WriteToServer throws.
                    Using Bc As New SqlBulkCopy(Cn)
                        Bc.DestinationTableName = "Process_DriverReport"
                        Bc.WriteToServer(Tbl)
                    End Using
                    Tbl.Dispose()

                    Result.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Passing SqlTrn enlists the copy in the caller's transaction, so a rollback by
                ' that transaction's owner also undoes these inserts.
                Using Bc As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    Bc.DestinationTableName = "Process_DriverReport"
                    Bc.WriteToServer(Tbl)
                End Using
                Tbl.Dispose()

                Result.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only after a successful write, so a failed batch stays queued and a
            ' successful one is not sent twice.
            InsertRow.Clear()
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = Result

        Return Result
    End Function

    ''' <summary>
    ''' Answers whether a row with this key exists by running GetDataByKey, which also replaces Rows
    ''' and LastExecutionResult.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pKodeLaporan As String) As Boolean
        Dim Result As Boolean

        Try
            If (GetDataByKey(pKodeLaporan).IsHasResult) Then
                Result = True
            Else
                Result = False
            End If
        Catch ex As Exception
            ' GetDataByKey catches errors inside its own Try, so what arrives here comes from
            ' outside it, such as opening the connection. Throw re-raises it with its original
            ' stack.
            Throw
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Public so a caller holding a reader over the same 17-column SELECT can reuse the mapping.
    ''' Clears Rows, adds one Process_DriverReportRow per record read, and returns True when at
    ''' least one row was added. Example: a key lookup that finds its row adds 1 row and returns
    ''' True.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As System.Data.SqlClient.SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read()
            Dim Row As New Process_DriverReportRow
            ' Ordinals follow the column order of the SELECT templates. BeginUpdate repeats the
            ' same copy logic into UpdateRow, so a change to one belongs in both.
            Row.KodeLaporan = Dr(0)
            Row.TanggalLaporan = Dr(1)
            Row.KodeKaryawan = Dr(2)
            Row.KodePerjalanan = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            Row.UraianLaporan = Dr(4)
            Row.Lintang = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
            Row.Bujur = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
            Row.AlamatByGps = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            Row.StatusLaporan = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            Row.Teratasi = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            Row.TipeMasalah = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
            Row.Image1 = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
            Row.Image2 = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
            Row.CB = Dr(13)
            Row.CO = Dr(14)
            Row.MB = IIf(Dr.IsDBNull(15), Nothing, Dr(15))
            Row.MO = IIf(Dr.IsDBNull(16), Nothing, Dr(16))
            Rows.Add(Row)
        End While

        ' The return value depends only on this read, because Rows was cleared at the start.
        If (Rows.Count > 0) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
