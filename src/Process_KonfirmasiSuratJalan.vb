Imports System.Data.SqlClient

''' <summary>
''' Wraps the SQL Server table Process_KonfirmasiSuratJalan. Each query method loads the rows it
''' reads into Rows and records its outcome in LastExecutionResult. Every method works in one of two
''' modes: standalone, where it opens and disposes its own connection from ConnectionString, or
''' inside a caller-owned SqlTrans, where it reuses that object's shared SqlCmd.
''' </summary>
Public Class Process_KonfirmasiSuratJalan
    ''' <summary>
    ''' Used only in standalone mode. It stays empty when the instance is built with the SqlTrans
    ''' constructor, and every method then takes the transaction branch instead.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader in standalone mode. With CloseConnection, closing the reader also
    ''' closes the connection the method opened; the explicit Dispose calls afterwards then release
    ''' it.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of every data method. The early exit in Update is the one path that
    ''' leaves it unchanged.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Replaced, not appended to, by every call to AssignResult and by BeginUpdate. After a delete
    ''' or a filtered update it holds the rows as they were before the change.
    ''' </summary>
    Public Rows As New List(Of Process_KonfirmasiSuratJalanRow)
    ''' <summary>
    ''' Pairs each field name with a spaced display name. PrepareNewColName rebuilds it each time
    ''' the DataTable property is read.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)

    ''' <summary>
    ''' Shortcut for the first loaded row. Reading it when Rows is empty throws
    ''' ArgumentOutOfRangeException, so check RowCount or the result type first.
    ''' </summary>
    Public ReadOnly Property Row As Process_KonfirmasiSuratJalanRow
        Get
            Return Rows.Item(0)
        End Get
    End Property

    Public ReadOnly Property RowCount As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new typed DataTable from Rows on every read, so later changes to Rows are not
    ''' reflected in a table already returned.
    ''' </summary>
    Public ReadOnly Property Process_KonfirmasiSuratJalanDataTable As DataTable
        Get
            ' Column order and types here must match the argument order of the Rows.Add call
            ' below, because values are matched to columns by position.
            Dim dSource As New DataTable("Process_KonfirmasiSuratJalan")
            With dSource
                .Columns.Add("NoKonfirmasiSuratJalan", GetType(String))
                .Columns.Add("TglKonfirmasi", GetType(DateTime))
                .Columns.Add("NoSuratJalan", GetType(String))
                .Columns.Add("QtyPaket", GetType(Integer))
                .Columns.Add("Catatan", GetType(String))
                .Columns.Add("KodeAgenPenerima", GetType(String))
                .Columns.Add("CB", GetType(String))
                .Columns.Add("CO", GetType(DateTime))
                .Columns.Add("MB", GetType(String))
                .Columns.Add("MO", GetType(DateTime))
                ' Each Row object becomes one DataRow with its ten values in declaration order.
                For Each cRow In Rows
                    .Rows.Add(cRow.NoKonfirmasiSuratJalan, cRow.TglKonfirmasi, cRow.NoSuratJalan, cRow.QtyPaket, _
                        cRow.Catatan, cRow.KodeAgenPenerima, cRow.CB, cRow.CO, cRow.MB, cRow.MO)
                Next
            End With

            ' Refreshes the name pairs immediately before they are handed to
            ' Common.ReplaceColumnName.
            PrepareNewColName()

            ' Passes the typed table and the field-to-display-name pairs, for example "QtyPaket"
            ' to "Qty Paket", to the shared helper. Its return value is what callers receive.
            Return Common.ReplaceColumnName(dSource, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Lists the pairs in the same order as the DataTable columns.
    ''' </summary>
    Public Sub PrepareNewColName()
        ' Clearing first keeps repeated reads of the DataTable property from adding the same pair
        ' twice.
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("NoKonfirmasiSuratJalan", "No Konfirmasi Surat Jalan"))
        SubColNameList.Add(New SubsColName("TglKonfirmasi", "Tgl Konfirmasi"))
        SubColNameList.Add(New SubsColName("NoSuratJalan", "No Surat Jalan"))
        SubColNameList.Add(New SubsColName("QtyPaket", "Qty Paket"))
        SubColNameList.Add(New SubsColName("Catatan", "Catatan"))
        SubColNameList.Add(New SubsColName("KodeAgenPenerima", "Kode Agen Penerima"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub

    ''' <summary>
    ''' Standalone mode: every call opens and disposes its own connection built from this string.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Set only by the second constructor. Its SqlCmd, SqlCon and SqlTrn belong to the caller, who
    ''' is responsible for committing or rolling back and closing.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Transaction mode: all commands run on the shared SqlCmd, so work from several calls commits
    ''' or rolls back together under the caller's control.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Key of the row loaded by BeginUpdate. Update uses it as the WHERE value, and after a
    ''' successful Update it follows the row's new key.
    ''' </summary>
    Private pkNoKonfirmasiSuratJalan As String = Nothing

    ''' <summary>
    ''' Unfiltered select. The column order here is the ordinal order that AssignResult reads,
    ''' positions 0 to 9.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalanSA As String = "SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], [QtyPaket], [Catatan], [KodeAgenPenerima], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan];"
    ''' <summary>
    ''' Loads every row of the table into Rows. The result is EMPTY when the table has no rows,
    ''' SUCCESS when it has at least one, and FAILED with the exception message when anything
    ''' throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim drSource As SqlDataReader = Nothing

        ' Setup happens outside the Try. A failure to open the connection therefore propagates to
        ' the caller instead of being turned into a FAILED result.
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FProcess_KonfirmasiSuratJalanSA
            cmd.Connection.Open()
        Else
            ' The shared SqlCmd is reconfigured on every call, because its text and timeout may
            ' still hold values from another method.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KonfirmasiSuratJalanSA
        End If

        ' Any database or read error below is caught and reported through the result rather than
        ' rethrown.
        Try
            If SqlTransObj Is Nothing Then
                drSource = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Parameters added by an earlier call on the shared command would otherwise still
                ' be attached, so they are cleared before executing.
                SqlTransObj.SqlCmd.Parameters.Clear()
                drSource = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' AssignResult replaces Rows and returns True when at least one row was read.
            execResult.IsHasResult = AssignResult(drSource)
            ' In standalone mode this also closes the connection, because of CommandBehaviour. In
            ' transaction mode the reader must be closed before the shared connection can run its
            ' next command.
            drSource.Close() : drSource = Nothing

            ' An empty table counts as EMPTY rather than FAILED, so callers can tell "no data"
            ' apart from an error.
            If Rows.Count = 0 Then
                execResult.Result = RESULTTYPE.EMPTY
            Else
                execResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' Closing the reader on failure frees the shared connection in transaction mode so the
            ' caller can still roll back.
            If drSource IsNot Nothing Then drSource.Close()
            execResult.MessageException = ex.Message
            execResult.Result = RESULTTYPE.FAILED
        End Try

        ' Only resources this method created are disposed. The transaction's command and
        ' connection are left to their owner.
        If SqlTransObj Is Nothing Then
            cmd.Connection.Dispose()
            cmd.Dispose()
        End If

        ' Stores the same object that is returned, so callers can inspect either one.
        LastExecutionResult = execResult
        GetData = execResult
    End Function


    ''' <summary>
    ''' Lookup by key. It is reused by GetDataByKey, BeginUpdate, IsKeyAvailable and indirectly by
    ''' Update.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalanSK As String = "SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], [QtyPaket], [Catatan], [KodeAgenPenerima], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan] WHERE [NoKonfirmasiSuratJalan] = @pNoKonfirmasiSuratJalan;"
    ''' <summary>
    ''' The key is passed as a VarChar parameter, not spliced into the SQL text. Rows is then filled
    ''' with every matching row, and the result is EMPTY when none match.
    ''' </summary>
    Public Function GetDataByKey(ByVal pNoKonfirmasiSuratJalan As String) As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim drSource As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FProcess_KonfirmasiSuratJalanSK
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KonfirmasiSuratJalanSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' The parameter is declared without a size, so the provider infers the length from
                ' the string value.
                cmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pNoKonfirmasiSuratJalan

                drSource = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoKonfirmasiSuratJalan

                drSource = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' IsHasResult is the flag IsKeyAvailable relies on to decide whether the key exists.
            execResult.IsHasResult = AssignResult(drSource)
            drSource.Close() : drSource = Nothing

            If Rows.Count = 0 Then
                execResult.Result = RESULTTYPE.EMPTY
            Else
                execResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If drSource IsNot Nothing Then drSource.Close()
            execResult.MessageException = ex.Message
            execResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Dispose()
            cmd.Dispose()
        End If

        LastExecutionResult = execResult
        GetDataByKey = execResult
    End Function


    ''' <summary>
    ''' {0} is replaced by the caller's Filter text exactly as given, with no quoting or parameters.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalanSAF As String = "SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], [QtyPaket], [Catatan], [KodeAgenPenerima], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan] WHERE {0};"
    ''' <summary>
    ''' Filter must be a complete T-SQL condition. For example, Filter "QtyPaket &gt; 5" produces
    ''' "... WHERE QtyPaket &gt; 5;", and an empty Filter produces "WHERE ;", which the server
    ''' rejects with an error reported as FAILED.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim drSource As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            ' Literal values inside Filter must already be quoted by the caller, for example
            ' "NoSuratJalan = 'SJ01'".
            cmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalanSAF, Filter)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalanSAF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
                drSource = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                drSource = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            execResult.IsHasResult = AssignResult(drSource)
            drSource.Close() : drSource = Nothing

            If Rows.Count = 0 Then
                execResult.Result = RESULTTYPE.EMPTY
            Else
                execResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If drSource IsNot Nothing Then drSource.Close()
            execResult.MessageException = ex.Message
            execResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Dispose()
            cmd.Dispose()
        End If

        LastExecutionResult = execResult
        GetDataFilter = execResult
    End Function

    ''' <summary>
    ''' {1} is the row count and {0} is the filter, matching the argument order of the String.Format
    ''' call below.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalanSAFTOPN As String = "SELECT TOP {1} [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], [QtyPaket], [Catatan], [KodeAgenPenerima], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan] WHERE {0};"
    ''' <summary>
    ''' For example, Filter "1=1" with NumberOfRows 10 yields "SELECT TOP 10 ... WHERE 1=1;". With
    ''' no ORDER BY, which rows are returned is up to the server. NumberOfRows 0 returns nothing and
    ''' gives EMPTY, and a negative value makes the server raise an error, reported as FAILED.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim drSource As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            ' NumberOfRows is formatted as plain digits into the TOP clause.
            cmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalanSAFTOPN, Filter, NumberOfRows)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalanSAFTOPN, Filter, NumberOfRows)
        End If

        Try
            If SqlTransObj Is Nothing Then
                drSource = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                drSource = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            execResult.IsHasResult = AssignResult(drSource)
            drSource.Close() : drSource = Nothing

            If Rows.Count = 0 Then
                execResult.Result = RESULTTYPE.EMPTY
            Else
                execResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If drSource IsNot Nothing Then drSource.Close()
            execResult.MessageException = ex.Message
            execResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Dispose()
            cmd.Dispose()
        End If

        LastExecutionResult = execResult
        GetDataFilterTopN = execResult
    End Function

    ''' <summary>
    ''' The insert is followed by a select of the same key in one batch. The reader skips the
    ''' INSERT's row count and returns the stored row, so Rows reflects what the server actually
    ''' saved.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalanI As String = "INSERT INTO [Process_KonfirmasiSuratJalan] ([NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], [QtyPaket], [Catatan], [KodeAgenPenerima], [CB], [CO], [MB], [MO]) VALUES (@pNoKonfirmasiSuratJalan, @pTglKonfirmasi, @pNoSuratJalan, @pQtyPaket, @pCatatan, @pKodeAgenPenerima, @pCB, @pCO, @pMB, @pMO); SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], [QtyPaket], [Catatan], [KodeAgenPenerima], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan] WHERE [NoKonfirmasiSuratJalan] = @pNoKonfirmasiSuratJalan;"
    ''' <summary>
    ''' All ten values are typed Object so callers can pass Nothing. Nothing is sent as DBNull,
    ''' while other values are converted by the provider to the declared SqlDbType. A duplicate key
    ''' or type mismatch raises a server error, which is reported as FAILED.
    ''' </summary>
    Public Function Insert(ByVal pNoKonfirmasiSuratJalan As Object, ByVal pTglKonfirmasi As Object, ByVal pNoSuratJalan As Object, ByVal pQtyPaket As Object, ByVal pCatatan As Object, ByVal pKodeAgenPenerima As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim drSource As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FProcess_KonfirmasiSuratJalanI
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KonfirmasiSuratJalanI
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                ' IIf evaluates both arms, which is harmless here because neither arm has side
                ' effects.
                cmd.Parameters(0).Value = IIf(pNoKonfirmasiSuratJalan Is Nothing, DBNull.Value, pNoKonfirmasiSuratJalan)
                cmd.Parameters.Add("@pTglKonfirmasi", SqlDbType.DateTime)
                cmd.Parameters(1).Value = IIf(pTglKonfirmasi Is Nothing, DBNull.Value, pTglKonfirmasi)
                cmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                cmd.Parameters(2).Value = IIf(pNoSuratJalan Is Nothing, DBNull.Value, pNoSuratJalan)
                cmd.Parameters.Add("@pQtyPaket", SqlDbType.Int)
                cmd.Parameters(3).Value = IIf(pQtyPaket Is Nothing, DBNull.Value, pQtyPaket)
                cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                cmd.Parameters(4).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                cmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                cmd.Parameters(5).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
                cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                cmd.Parameters(6).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                cmd.Parameters(7).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                cmd.Parameters(8).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                cmd.Parameters(9).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)

                ' The parameter indexes 0 to 9 must stay aligned with the Add calls above, because
                ' values are assigned by position.
                drSource = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' This branch mirrors the standalone parameter list exactly. A column added to one
                ' branch must also be added to the other.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pNoKonfirmasiSuratJalan Is Nothing, DBNull.Value, pNoKonfirmasiSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglKonfirmasi", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTglKonfirmasi Is Nothing, DBNull.Value, pTglKonfirmasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pNoSuratJalan Is Nothing, DBNull.Value, pNoSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pQtyPaket", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pQtyPaket Is Nothing, DBNull.Value, pQtyPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)

                drSource = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' On success Rows holds the inserted row as reread from the table.
            execResult.IsHasResult = AssignResult(drSource)
            drSource.Close() : drSource = Nothing

            ' The result is SUCCESS whenever no exception occurred, regardless of whether Rows
            ' ended up empty.
            execResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If drSource IsNot Nothing Then drSource.Close()
            execResult.MessageException = ex.Message
            execResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Dispose()
            cmd.Dispose()
        End If

        LastExecutionResult = execResult
        Insert = execResult
    End Function


    ''' <summary>
    ''' The SELECT runs before the DELETE in the same batch, so the reader returns the rows about to
    ''' be removed.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalanD As String = "SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], [QtyPaket], [Catatan], [KodeAgenPenerima], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan] WHERE [NoKonfirmasiSuratJalan] = @pNoKonfirmasiSuratJalan; DELETE FROM [Process_KonfirmasiSuratJalan] WHERE [NoKonfirmasiSuratJalan] = @pNoKonfirmasiSuratJalan;"
    ''' <summary>
    ''' After this call Rows holds the deleted row or rows and IsHasResult shows whether anything
    ''' matched. A key that does not exist still yields SUCCESS, with IsHasResult False.
    ''' </summary>
    Public Function DeleteByKey(ByVal pNoKonfirmasiSuratJalan As String) As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim drSource As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FProcess_KonfirmasiSuratJalanD
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KonfirmasiSuratJalanD
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pNoKonfirmasiSuratJalan

                drSource = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoKonfirmasiSuratJalan

                drSource = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Reads the pre-delete snapshot. The DELETE's row count produces no result set to
            ' read.
            execResult.IsHasResult = AssignResult(drSource)
            drSource.Close() : drSource = Nothing

            ' SUCCESS means only that the batch ran, not that a row was removed.
            execResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If drSource IsNot Nothing Then drSource.Close()
            execResult.MessageException = ex.Message
            execResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Dispose()
            cmd.Dispose()
        End If

        LastExecutionResult = execResult
        DeleteByKey = execResult
    End Function

    ''' <summary>
    ''' Filter fills both {0} placeholders, so the rows selected are the same set the DELETE
    ''' removes, provided nothing else changes them in between.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalanDF As String = "SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], [QtyPaket], [Catatan], [KodeAgenPenerima], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan] WHERE {0}; DELETE FROM [Process_KonfirmasiSuratJalan] WHERE {0};"
    ''' <summary>
    ''' Deletes every row matching the caller's raw condition and returns them in Rows. For example,
    ''' Filter "KodeAgenPenerima = 'AG1'" reports and removes all of that agent's rows. A Filter of
    ''' "1=1" empties the table.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim drSource As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            ' The single Filter argument is substituted at both {0} positions.
            cmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalanDF, Filter)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalanDF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
                drSource = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                drSource = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows ends up holding the deleted rows captured by the leading SELECT.
            execResult.IsHasResult = AssignResult(drSource)
            drSource.Close() : drSource = Nothing

            execResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If drSource IsNot Nothing Then drSource.Close()
            execResult.MessageException = ex.Message
            execResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Dispose()
            cmd.Dispose()
        End If

        LastExecutionResult = execResult
        DeleteFilter = execResult
    End Function


    ''' <summary>
    ''' TRUNCATE removes all rows without returning any. Inside a transaction its effect is undone
    ''' if the caller rolls back.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalanT As String = "TRUNCATE TABLE [Process_KonfirmasiSuratJalan];"
    ''' <summary>
    ''' Runs through ExecuteReader like the other methods. Rows is therefore emptied by AssignResult
    ''' and IsHasResult is False on success.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim drSource As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FProcess_KonfirmasiSuratJalanT
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KonfirmasiSuratJalanT
        End If

        Try
            If SqlTransObj Is Nothing Then
                drSource = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                drSource = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' No result set comes back, so this only clears Rows.
            execResult.IsHasResult = AssignResult(drSource)
            drSource.Close() : drSource = Nothing

            execResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If drSource IsNot Nothing Then drSource.Close()
            execResult.MessageException = ex.Message
            execResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Dispose()
            cmd.Dispose()
        End If

        LastExecutionResult = execResult
        Truncate = execResult
    End Function


    Private FProcess_KonfirmasiSuratJalanU As String = "UPDATE [Process_KonfirmasiSuratJalan] SET [NoKonfirmasiSuratJalan] = @ppkNoKonfirmasiSuratJalan, [TglKonfirmasi] = @pTglKonfirmasi, [NoSuratJalan] = @pNoSuratJalan, [QtyPaket] = @pQtyPaket, [Catatan] = @pCatatan, [KodeAgenPenerima] = @pKodeAgenPenerima, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [NoKonfirmasiSuratJalan] = @pkNoKonfirmasiSuratJalan; SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], [QtyPaket], [Catatan], [KodeAgenPenerima], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan] WHERE [NoKonfirmasiSuratJalan] = @ppkNoKonfirmasiSuratJalan;"
    ''' <summary>
    ''' Editable copy filled by BeginUpdate. The caller changes its properties and then calls
    ''' Update, which writes every column from it.
    ''' </summary>
    Public UpdateRow As New Process_KonfirmasiSuratJalanRow
    ''' <summary>
    ''' First step of a keyed update: it loads the row into UpdateRow instead of Rows, and remembers
    ''' the key for Update. The result is EMPTY when the key is not found, SUCCESS when it is, and
    ''' FAILED on error. IsHasResult is not set here.
    ''' </summary>
    Public Function BeginUpdate(ByVal pNoKonfirmasiSuratJalan As String) As ExecutionResult
        ' Stored before the query runs, so the key is remembered even when the lookup finds
        ' nothing or fails.
        pkNoKonfirmasiSuratJalan = pNoKonfirmasiSuratJalan
        Dim execResult As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim drSource As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FProcess_KonfirmasiSuratJalanSK
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KonfirmasiSuratJalanSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pNoKonfirmasiSuratJalan

                drSource = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoKonfirmasiSuratJalan

                drSource = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows is emptied even though this method fills only UpdateRow.
            Rows.Clear()
            ' A fresh object ensures that values from an earlier BeginUpdate do not survive when
            ' this key has no row.
            UpdateRow = New Process_KonfirmasiSuratJalanRow
            ' Stays EMPTY unless the loop below reads at least one row.
            execResult.Result = RESULTTYPE.EMPTY
            While drSource.Read
                ' Read without a null check, so the loop expects a non-null key column.
                UpdateRow.NoKonfirmasiSuratJalan = drSource.Item(0)
                ' IsDBNull is tested first so that database nulls become Nothing on the row
                ' object.
                UpdateRow.TglKonfirmasi = IIf(drSource.IsDBNull(1), Nothing, drSource.Item(1))
                UpdateRow.NoSuratJalan = IIf(drSource.IsDBNull(2), Nothing, drSource.Item(2))
                ' A null quantity is loaded as 0 rather than Nothing. Update will therefore write
                ' 0 back, not NULL.
                If drSource.IsDBNull(3) Then
                    UpdateRow.QtyPaket = 0
                Else
                    UpdateRow.QtyPaket = drSource.Item(3)
                End If

                UpdateRow.Catatan = IIf(drSource.IsDBNull(4), Nothing, drSource.Item(4))
                UpdateRow.KodeAgenPenerima = IIf(drSource.IsDBNull(5), Nothing, drSource.Item(5))
                UpdateRow.CB = IIf(drSource.IsDBNull(6), Nothing, drSource.Item(6))
                UpdateRow.CO = IIf(drSource.IsDBNull(7), Nothing, drSource.Item(7))
                UpdateRow.MB = IIf(drSource.IsDBNull(8), Nothing, drSource.Item(8))
                UpdateRow.MO = IIf(drSource.IsDBNull(9), Nothing, drSource.Item(9))
                ' When several rows match, each read overwrites the fields, so the last one wins.
                execResult.Result = RESULTTYPE.SUCCESS

            End While
            drSource.Close() : drSource = Nothing

        Catch ex As Exception
            If drSource IsNot Nothing Then drSource.Close()
            execResult.MessageException = ex.Message
            execResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Dispose()
            cmd.Dispose()
        End If

        LastExecutionResult = execResult
        BeginUpdate = execResult
    End Function

    ''' <summary>
    ''' Writes all ten UpdateRow values to the row whose key BeginUpdate stored, then rereads it
    ''' into Rows. It must be preceded by BeginUpdate. Setting UpdateRow.NoKonfirmasiSuratJalan to a
    ''' new value renames the key.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' In VB a Nothing string compares equal to "", so both an unset key and an empty key
        ' return a new default ExecutionResult without querying. LastExecutionResult is also left
        ' unchanged.
        If pkNoKonfirmasiSuratJalan = Nothing Then
            Update = New ExecutionResult()
            Exit Function
        End If

        Dim execResult As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim drSource As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FProcess_KonfirmasiSuratJalanU
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KonfirmasiSuratJalanU
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' Standalone only: this reloads Rows and sets LastExecutionResult for the stored
                ' key on its own connection. Both are overwritten again once the update batch
                ' runs.
                GetDataByKey(pkNoKonfirmasiSuratJalan)

                ' Index 0 carries the original key used in the WHERE clause.
                cmd.Parameters.Add("@pkNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pkNoKonfirmasiSuratJalan

                ' Index 1 carries the key value written into the row. For example,
                ' BeginUpdate("A") followed by setting UpdateRow.NoKonfirmasiSuratJalan to "B"
                ' updates row A so that its key becomes B.
                cmd.Parameters.Add("@ppkNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                cmd.Parameters(1).Value = UpdateRow.NoKonfirmasiSuratJalan
                cmd.Parameters.Add("@pTglKonfirmasi", SqlDbType.DateTime)
                cmd.Parameters(2).Value = IIf(UpdateRow.TglKonfirmasi Is Nothing, DBNull.Value, UpdateRow.TglKonfirmasi)
                cmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                cmd.Parameters(3).Value = IIf(UpdateRow.NoSuratJalan Is Nothing, DBNull.Value, UpdateRow.NoSuratJalan)
                cmd.Parameters.Add("@pQtyPaket", SqlDbType.Int)
                ' QtyPaket as loaded by BeginUpdate is 0 when the column was null, so this writes
                ' 0 in that case.
                cmd.Parameters(4).Value = IIf(UpdateRow.QtyPaket Is Nothing, DBNull.Value, UpdateRow.QtyPaket)
                cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                cmd.Parameters(5).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                cmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                cmd.Parameters(6).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerima)
                cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                cmd.Parameters(7).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                cmd.Parameters(8).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                cmd.Parameters(9).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                cmd.Parameters(10).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)

                drSource = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' This must list the same eleven parameters in the same order as the standalone
                ' branch, so that indexes 0 to 10 match.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkNoKonfirmasiSuratJalan

                SqlTransObj.SqlCmd.Parameters.Add("@ppkNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.NoKonfirmasiSuratJalan
                SqlTransObj.SqlCmd.Parameters.Add("@pTglKonfirmasi", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.TglKonfirmasi Is Nothing, DBNull.Value, UpdateRow.TglKonfirmasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.NoSuratJalan Is Nothing, DBNull.Value, UpdateRow.NoSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pQtyPaket", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.QtyPaket Is Nothing, DBNull.Value, UpdateRow.QtyPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)

                drSource = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            execResult.IsHasResult = AssignResult(drSource)
            drSource.Close() : drSource = Nothing
            ' Later Update calls now target the row under its new key. For example, after renaming
            ' A to B, the next Update uses WHERE key = 'B'.
            pkNoKonfirmasiSuratJalan = UpdateRow.NoKonfirmasiSuratJalan

            ' SUCCESS is set even if no row matched the stored key. In that case the trailing
            ' SELECT still returns any row already holding the new key.
            execResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If drSource IsNot Nothing Then drSource.Close()
            execResult.MessageException = ex.Message
            execResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Dispose()
            cmd.Dispose()
        End If

        LastExecutionResult = execResult
        Update = execResult
    End Function

    ''' <summary>
    ''' The SELECT runs before the UPDATE, so Rows gets the values as they were before the change.
    ''' {0} is the condition and {1} the SET list, both inserted as raw SQL.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalanUF As String = "SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], [QtyPaket], [Catatan], [KodeAgenPenerima], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan] WHERE {0}; UPDATE [Process_KonfirmasiSuratJalan] SET {1} WHERE {0};"
    ''' <summary>
    ''' For example, Filter "NoSuratJalan = 'SJ1'" with SetValues "QtyPaket = 3" returns the old
    ''' rows and sets their quantity to 3. An empty SetValues produces "SET WHERE", which fails on
    ''' the server.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim execResult As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim drSource As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            ' Filter is substituted twice (both {0}) and SetValues once ({1}).
            cmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalanUF, Filter, SetValues)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalanUF, Filter, SetValues)
        End If

        Try
            If SqlTransObj Is Nothing Then
                drSource = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                drSource = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows holds the rows as they were before the update was applied.
            execResult.IsHasResult = AssignResult(drSource)
            drSource.Close() : drSource = Nothing

            execResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If drSource IsNot Nothing Then drSource.Close()
            execResult.MessageException = ex.Message
            execResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Dispose()
            cmd.Dispose()
        End If

        LastExecutionResult = execResult
        UpdateFilter = execResult
    End Function


    ''' <summary>
    ''' Queue of rows for BulkInsert. Callers add to it, and it is cleared only after a successful
    ''' copy.
    ''' </summary>
    Public InsertRow As New List(Of Process_KonfirmasiSuratJalanRow)
    ''' <summary>
    ''' Copies every queued row in one SqlBulkCopy operation. Unlike the other writers, it never
    ''' touches Rows and never rereads what was stored. Any failure is reported as FAILED, and the
    ''' queue is kept, so a retry sends the same rows again.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim execResult As New ExecutionResult
        Try
            ' The columns are left untyped, so values are held as strings and converted by the
            ' bulk copy to the destination column types.
            Dim table As New DataTable("Process_KonfirmasiSuratJalan")
            table.Columns.Add("NoKonfirmasiSuratJalan")
            table.Columns.Add("TglKonfirmasi")
            table.Columns.Add("NoSuratJalan")
            table.Columns.Add("QtyPaket")
            table.Columns.Add("Catatan")
            table.Columns.Add("KodeAgenPenerima")
            table.Columns.Add("CB")
            table.Columns.Add("CO")
            table.Columns.Add("MB")
            table.Columns.Add("MO")

            ' RowArray must yield ten values in the column order declared above. Values are placed
            ' by position, and the bulk copy also maps columns by position by default.
            For Each r In InsertRow
                table.Rows.Add(r.RowArray)
            Next

            ' Setup happens inside the Try here, so even a connection failure becomes a FAILED
            ' result.
            If SqlTransObj Is Nothing Then
                Using connection As New SqlConnection(ConnectionString)
                    connection.Open()

                    Using bulkCopy As New SqlBulkCopy(connection)
                        bulkCopy.DestinationTableName = "Process_KonfirmasiSuratJalan"
                        bulkCopy.WriteToServer(table)
                    End Using

                    table.Dispose()
                    execResult.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' In transaction mode the copy enlists in the caller's connection and transaction,
                ' so a rollback also undoes the inserted rows.
                Using bulkCopy As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    bulkCopy.DestinationTableName = "Process_KonfirmasiSuratJalan"
                    bulkCopy.WriteToServer(table)
                End Using

                table.Dispose()
                execResult.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only when the copy succeeded, because an exception skips straight to the
            ' Catch.
            InsertRow.Clear()

        Catch ex As Exception
            execResult.MessageException = ex.Message
            execResult.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = execResult
        BulkInsert = execResult
    End Function


    ''' <summary>
    ''' Returns True when a row with this key already exists. It runs GetDataByKey, which also
    ''' replaces Rows and LastExecutionResult.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pNoKonfirmasiSuratJalan As String) As Boolean
        Try
            ' GetDataByKey catches query errors itself, so the result's IsHasResult decides the
            ' return value.
            If GetDataByKey(pNoKonfirmasiSuratJalan).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Rethrows unchanged, for example when the connection cannot be opened, because that
            ' setup happens outside GetDataByKey's Try.
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Shared reader-to-Rows mapper for every method except BeginUpdate. Columns are read by
    ''' ordinal 0 to 9, so any SQL feeding it must select the columns in exactly this order.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        ' Clearing first means each call replaces the previous results instead of appending to
        ' them.
        Rows.Clear()
        While Dr.Read
            Dim cRow As New Process_KonfirmasiSuratJalanRow
            ' Read without a null check, so a null key would throw and the caller's Catch would
            ' report FAILED.
            cRow.NoKonfirmasiSuratJalan = Dr.Item(0)
            ' IIf evaluates both arms, but reading Item on a null column returns DBNull without
            ' throwing, so only the test decides the value.
            cRow.TglKonfirmasi = IIf(Dr.IsDBNull(1), Nothing, Dr.Item(1))
            cRow.NoSuratJalan = IIf(Dr.IsDBNull(2), Nothing, Dr.Item(2))
            ' Nulls become 0 here rather than Nothing, matching the handling in BeginUpdate.
            If Dr.IsDBNull(3) Then
                cRow.QtyPaket = 0
            Else
                cRow.QtyPaket = Dr.Item(3)
            End If

            cRow.Catatan = IIf(Dr.IsDBNull(4), Nothing, Dr.Item(4))
            cRow.KodeAgenPenerima = IIf(Dr.IsDBNull(5), Nothing, Dr.Item(5))
            cRow.CB = IIf(Dr.IsDBNull(6), Nothing, Dr.Item(6))
            cRow.CO = IIf(Dr.IsDBNull(7), Nothing, Dr.Item(7))
            cRow.MB = IIf(Dr.IsDBNull(8), Nothing, Dr.Item(8))
            cRow.MO = IIf(Dr.IsDBNull(9), Nothing, Dr.Item(9))

            Rows.Add(cRow)
        End While
        ' True means at least one row was read. The callers store this value as IsHasResult.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
