Imports System.Data.SqlClient

''' <summary>
''' Data-access class for the Process_ClaimBon table, with one method per SQL statement. Every query
''' method loads what it reads into Rows through AssignResult and stores its outcome in
''' LastExecutionResult. It works in one of two modes, chosen by the constructor. Given a connection
''' string, each call opens and closes its own SqlConnection. Given a SqlTrans, each call reuses the
''' shared command in SqlTransObj.SqlCmd and leaves that connection open.
''' </summary>
Public Class Process_ClaimBon
    ''' <summary>
    ''' Read only when SqlTransObj is Nothing. Each call then builds a new SqlConnection from it. It
    ''' stays empty when the SqlTrans constructor is used.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the own-connection path. With CloseConnection, closing the
    ''' reader also closes its connection. The explicit Connection.Close afterwards still runs and
    ''' adds nothing in that case.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection

    ''' <summary>
    ''' Set at the end of every operation that runs to completion, so it mirrors the value the last
    ''' call returned. Update and UpdateNoSelect leave it untouched when they return early because
    ''' pkIdx is 0.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Shared result buffer. AssignResult clears it and refills it on every query, so a later call
    ''' replaces rows an earlier call loaded. Keep a reference to the list contents before making
    ''' another call if they are still needed.
    ''' </summary>
    Public Rows As New List(Of Process_ClaimBonRow)
    ''' <summary>
    ''' Convenience accessor for the first loaded row. It indexes Rows(0) directly, so when Rows is
    ''' empty the List throws ArgumentOutOfRangeException. Check RowCount or the result's
    ''' EMPTY/SUCCESS status first.
    ''' </summary>
    Public ReadOnly Property Row As Process_ClaimBonRow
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
    ''' Working copy for the BeginUpdate → edit → Update sequence. BeginUpdate replaces it with a
    ''' fresh object filled from the database. Update and UpdateNoSelect send its field values as
    ''' the new column values.
    ''' </summary>
    Public UpdateRow As New Process_ClaimBonRow
    ''' <summary>
    ''' Staging list for BulkInsert. Callers add rows here, and BulkInsert clears the list only
    ''' after the server accepts the copy.
    ''' </summary>
    Public InsertRow As New List(Of Process_ClaimBonRow)
    ''' <summary>
    ''' Rebuilds a new typed DataTable from the current Rows on every access, so it reflects
    ''' whatever the last query loaded. Columns are typed (Int32, DateTime, Decimal, String) so the
    ''' table can be bound and sorted with proper types.
    ''' </summary>
    Public ReadOnly Property Process_ClaimBonDataTable As DataTable
        Get
            Dim Result As DataTable = New DataTable("Process_ClaimBon")

            Result.Columns.Add("Idx", GetType(System.Int32))
            Result.Columns.Add("CreatedBy", GetType(System.String))
            Result.Columns.Add("CreatedOn", GetType(System.DateTime))
            Result.Columns.Add("ModifiedBy", GetType(System.String))
            Result.Columns.Add("ModifiedOn", GetType(System.DateTime))
            Result.Columns.Add("UserId", GetType(System.String))
            Result.Columns.Add("Tanggal", GetType(System.DateTime))
            Result.Columns.Add("Latitude", GetType(System.String))
            Result.Columns.Add("Longitude", GetType(System.String))
            Result.Columns.Add("Status", GetType(System.String))
            Result.Columns.Add("Photo", GetType(System.String))
            Result.Columns.Add("TanggalBayar", GetType(System.DateTime))
            Result.Columns.Add("Nominal", GetType(System.Decimal))
            Result.Columns.Add("Keterangan", GetType(System.String))

            ' Values are added positionally, so the argument order here must match the column Add
            ' order above. Nothing values become empty cells.
            For Each row As Process_ClaimBonRow In Rows
                Result.Rows.Add(row.Idx, row.CreatedBy, row.CreatedOn, row.ModifiedBy, row.ModifiedOn, row.UserId, row.Tanggal,
                                   row.Latitude, row.Longitude, row.Status, row.Photo, row.TanggalBayar, row.Nominal, row.Keterangan)
            Next
            ' Refreshes the rename list before it is used, so the property works even if
            ' PrepareNewColName was never called directly.
            PrepareNewColName()

            ' Hands the table and the name pairs to ReplaceColumnName. The returned table, not
            ' Result itself, is what callers receive.
            Return ReplaceColumnName(Result, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Pairs of source column name and display label used by the DataTable property. It holds
    ''' exactly fourteen pairs after PrepareNewColName runs.
    ''' </summary>
    Dim SubColNameList As New List(Of SubsColName)
    Public Sub PrepareNewColName()
        ' Clearing first keeps repeated property reads from piling up duplicate pairs. Without it,
        ' each access would append another fourteen entries.
        SubColNameList.Clear()

        SubColNameList.Add(New SubsColName("Idx", "Idx"))
        ' Only some labels differ from their column names, for example "CreatedBy" becomes
        ' "Created By" and "TanggalBayar" becomes "Tanggal Bayar". The rest map to themselves.
        SubColNameList.Add(New SubsColName("CreatedBy", "Created By"))
        SubColNameList.Add(New SubsColName("CreatedOn", "Created On"))
        SubColNameList.Add(New SubsColName("ModifiedBy", "Modified By"))
        SubColNameList.Add(New SubsColName("ModifiedOn", "Modified On"))
        SubColNameList.Add(New SubsColName("UserId", "User Id"))
        SubColNameList.Add(New SubsColName("Tanggal", "Tanggal"))
        SubColNameList.Add(New SubsColName("Latitude", "Latitude"))
        SubColNameList.Add(New SubsColName("Longitude", "Longitude"))
        SubColNameList.Add(New SubsColName("Status", "Status"))
        SubColNameList.Add(New SubsColName("Photo", "Photo"))
        SubColNameList.Add(New SubsColName("TanggalBayar", "Tanggal Bayar"))
        SubColNameList.Add(New SubsColName("Nominal", "Nominal"))
        SubColNameList.Add(New SubsColName("Keterangan", "Keterangan"))
    End Sub

    ''' <summary>
    ''' Own-connection mode. SqlTransObj stays Nothing, so every method opens a fresh connection
    ''' with this string and closes it before returning.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Shared-command mode. Every method reuses SqlTransObj.SqlCmd, overwriting its CommandText,
    ''' CommandTimeout and Parameters on each call. The caller that owns the SqlTrans decides when
    ''' its connection is closed.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Nothing selects own-connection mode. Each method tests this field three times: when
    ''' preparing the command, when binding parameters and when cleaning up. All three tests must
    ''' agree.
    ''' </summary>
    Private SqlTransObj As SqlTrans

    Dim pkIdx As Integer = 0

    ''' <summary>
    ''' Column order here fixes the ordinals 0–13 that AssignResult and BeginUpdate read, so every
    ''' SELECT in this class lists the same fourteen columns in this order.
    ''' </summary>
    Private FProcess_ClaimBonSA As String = "SELECT [Idx], [CreatedBy], [CreatedOn], [ModifiedBy], [ModifiedOn], [UserId], [Tanggal], [Latitude], [Longitude], [Status], [Photo], [TanggalBayar], [Nominal], [Keterangan] FROM [Process_ClaimBon];"
    ''' <summary>
    ''' {0} is replaced by the caller's filter text as-is through String.Format, so the text must be
    ''' a complete SQL condition such as "[Status] = 'A'".
    ''' </summary>
    Private FProcess_ClaimBonSAF As String = "SELECT [Idx], [CreatedBy], [CreatedOn], [ModifiedBy], [ModifiedOn], [UserId], [Tanggal], [Latitude], [Longitude], [Status], [Photo], [TanggalBayar], [Nominal], [Keterangan] FROM [Process_ClaimBon] WHERE {0};"
    ''' <summary>
    ''' {0} is the WHERE condition and {1} the row count. For example, Filter "[UserId] = 'u1'" with
    ''' NumberOfRows 5 becomes "SELECT TOP 5 ... WHERE [UserId] = 'u1';".
    ''' </summary>
    Private FProcess_ClaimBonSAFTOPN As String = "SELECT TOP {1} [Idx], [CreatedBy], [CreatedOn], [ModifiedBy], [ModifiedOn], [UserId], [Tanggal], [Latitude], [Longitude], [Status], [Photo], [TanggalBayar], [Nominal], [Keterangan] FROM [Process_ClaimBon] WHERE {0};"
    Private FProcess_ClaimBonSK As String = "SELECT [Idx], [CreatedBy], [CreatedOn], [ModifiedBy], [ModifiedOn], [UserId], [Tanggal], [Latitude], [Longitude], [Status], [Photo], [TanggalBayar], [Nominal], [Keterangan] FROM [Process_ClaimBon] WHERE [Idx] = @pIdx;"

    ''' <summary>
    ''' [Idx] is not in the insert list, so its value comes from the server. The trailing SELECT
    ''' uses SCOPE_IDENTITY() to read back the row just inserted in this batch, which lets Insert
    ''' return the generated Idx in Rows.
    ''' </summary>
    Private FProcess_ClaimBonI As String = "INSERT INTO [Process_ClaimBon] ([CreatedBy], [CreatedOn], [ModifiedBy], [ModifiedOn], [UserId], [Tanggal], [Latitude], [Longitude], [Status], [Photo], [TanggalBayar], [Nominal], [Keterangan]) VALUES (@pCreatedBy, @pCreatedOn, @pModifiedBy, @pModifiedOn, @pUserId, @pTanggal, @pLatitude, @pLongitude, @pStatus, @pPhoto, @pTanggalBayar, @pNominal, @pKeterangan); SELECT [Idx], [CreatedBy], [CreatedOn], [ModifiedBy], [ModifiedOn], [UserId], [Tanggal], [Latitude], [Longitude], [Status], [Photo], [TanggalBayar], [Nominal], [Keterangan] FROM [Process_ClaimBon] WHERE [Idx] = SCOPE_IDENTITY();"
    ''' <summary>
    ''' Insert without the read-back SELECT, so the reader returns no result set.
    ''' </summary>
    Private FProcess_ClaimBonI_NS As String = "INSERT INTO [Process_ClaimBon] ([CreatedBy], [CreatedOn], [ModifiedBy], [ModifiedOn], [UserId], [Tanggal], [Latitude], [Longitude], [Status], [Photo], [TanggalBayar], [Nominal], [Keterangan]) VALUES (@pCreatedBy, @pCreatedOn, @pModifiedBy, @pModifiedOn, @pUserId, @pTanggal, @pLatitude, @pLongitude, @pStatus, @pPhoto, @pTanggalBayar, @pNominal, @pKeterangan);"

    ''' <summary>
    ''' The SELECT runs before the DELETE in the same batch, so the reader returns the row as it was
    ''' before removal.
    ''' </summary>
    Private FProcess_ClaimBonD As String = "SELECT [Idx], [CreatedBy], [CreatedOn], [ModifiedBy], [ModifiedOn], [UserId], [Tanggal], [Latitude], [Longitude], [Status], [Photo], [TanggalBayar], [Nominal], [Keterangan] FROM [Process_ClaimBon] WHERE [Idx] = @pIdx; DELETE FROM [Process_ClaimBon] WHERE [Idx] = @pIdx;"
    ''' <summary>
    ''' The same filter text fills both {0} slots. The rows returned are those matching the
    ''' condition just before they are deleted.
    ''' </summary>
    Private FProcess_ClaimBonDF As String = "SELECT [Idx], [CreatedBy], [CreatedOn], [ModifiedBy], [ModifiedOn], [UserId], [Tanggal], [Latitude], [Longitude], [Status], [Photo], [TanggalBayar], [Nominal], [Keterangan] FROM [Process_ClaimBon] WHERE {0}; DELETE FROM [Process_ClaimBon] WHERE {0};"
    ''' <summary>
    ''' Removes all rows. The statement returns no result set, so the method that runs it ends with
    ''' Rows empty.
    ''' </summary>
    Private FProcess_ClaimBonT As String = "TRUNCATE TABLE [Process_ClaimBon];"
    Private FProcess_ClaimBonU As String = "UPDATE [Process_ClaimBon] SET [CreatedBy] = @pCreatedBy, [CreatedOn] = @pCreatedOn, [ModifiedBy] = @pModifiedBy, [ModifiedOn] = @pModifiedOn, [UserId] = @pUserId, [Tanggal] = @pTanggal, [Latitude] = @pLatitude, [Longitude] = @pLongitude, [Status] = @pStatus, [Photo] = @pPhoto, [TanggalBayar] = @pTanggalBayar, [Nominal] = @pNominal, [Keterangan] = @pKeterangan WHERE [Idx] = @pkIdx; SELECT [Idx], [CreatedBy], [CreatedOn], [ModifiedBy], [ModifiedOn], [UserId], [Tanggal], [Latitude], [Longitude], [Status], [Photo], [TanggalBayar], [Nominal], [Keterangan] FROM [Process_ClaimBon] WHERE [Idx] = @pkIdx;"
    Private FProcess_ClaimBonU_NS As String = "UPDATE [Process_ClaimBon] SET [CreatedBy] = @pCreatedBy, [CreatedOn] = @pCreatedOn, [ModifiedBy] = @pModifiedBy, [ModifiedOn] = @pModifiedOn, [UserId] = @pUserId, [Tanggal] = @pTanggal, [Latitude] = @pLatitude, [Longitude] = @pLongitude, [Status] = @pStatus, [Photo] = @pPhoto, [TanggalBayar] = @pTanggalBayar, [Nominal] = @pNominal, [Keterangan] = @pKeterangan WHERE [Idx] = @pkIdx;"
    ''' <summary>
    ''' The SELECT comes first, so the rows returned carry their values from before the update. {1}
    ''' is a raw SET list, for example "[Status] = 'X'".
    ''' </summary>
    Private FProcess_ClaimBonUF As String = "SELECT [Idx], [CreatedBy], [CreatedOn], [ModifiedBy], [ModifiedOn], [UserId], [Tanggal], [Latitude], [Longitude], [Status], [Photo], [TanggalBayar], [Nominal], [Keterangan] FROM [Process_ClaimBon] WHERE {0}; UPDATE [Process_ClaimBon] SET {1} WHERE {0};"

    ''' <summary>
    ''' Loads every row of the table into Rows. The result is EMPTY when the table has no rows,
    ''' SUCCESS otherwise, and FAILED with the exception message when the query throws. The other
    ''' read and write methods follow the same prepare/execute/clean-up pattern.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        ' Own-connection mode builds a new command and connection. Shared mode only reconfigures
        ' the SqlTrans command, which is already bound to its connection and transaction.
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            ' CommandTimeout is applied in both modes, so a shared command never keeps a timeout
            ' set elsewhere.
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FProcess_ClaimBonSA
            ' The connection is opened outside the Try, so a failure to connect propagates as an
            ' exception instead of being turned into a FAILED result.
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_ClaimBonSA
        End If
        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command may still carry parameters from the previous call. Clearing
                ' them keeps stale @p values from being sent with this parameterless query.
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult replaces Rows and returns True only if at least one row was read.
            ' IsHasResult therefore reflects this query alone.
            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            ' Status follows the row count. For example, 0 rows gives EMPTY and 3 rows gives
            ' SUCCESS.
            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' Closes a reader left open by an error during reading, so the connection can be
            ' closed below.
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        ' Only the connection this method created is closed and disposed. In shared mode the
        ' SqlTrans connection must stay open for later calls in the same transaction.
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Loads the rows whose [Idx] equals pIdx. An unknown key gives EMPTY with Rows cleared.
    ''' IsKeyAvailable, Update and UpdateNoSelect reuse this method.
    ''' </summary>
    Public Function GetDataByKey(ByVal pIdx As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FProcess_ClaimBonSK
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_ClaimBonSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' The parameter is added and then addressed by position 0. This works because the
                ' command is brand new and has no other parameters.
                cmd.Parameters.Add("@pIdx", SqlDbType.Int)
                cmd.Parameters(0).Value = pIdx
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pIdx", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pIdx
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Loads the rows matching a caller-supplied SQL condition. The condition is placed as text
    ''' after WHERE, so it may refer to any of the fourteen columns. An empty Filter leaves "WHERE
    ''' ;", which the server rejects, and that rejection comes back as FAILED.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = String.Format(FProcess_ClaimBonSAF, Filter)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_ClaimBonSAF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Only a Clear is needed here, because all values are already embedded in the
                ' command text.
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        ' The reader is closed after the Try rather than inside the Catch. After a successful read
        ' dr is already Nothing, so this line only acts after a failure.
        If dr IsNot Nothing Then dr.Close()
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Like GetDataFilter, but caps the number of rows returned with TOP. Without an ORDER BY in
    ''' the filter text, which rows fall inside the cap is decided by the server.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            ' Filter fills {0} and NumberOfRows fills {1}, in that argument order, even though the
            ' TOP slot comes first in the SQL text.
            cmd.CommandText = String.Format(FProcess_ClaimBonSAFTOPN, Filter, NumberOfRows)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_ClaimBonSAFTOPN, Filter, NumberOfRows)
        End If
        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Inserts one row and reads it back. Afterwards Rows holds the stored row, including its
    ''' server-assigned Idx, which callers can read as Row.Idx. Each argument is an Object, so any
    ''' value SqlClient can convert to the declared column type is accepted, and Nothing is stored
    ''' as NULL.
    ''' </summary>
    Public Function Insert(
         ByVal pCreatedBy As Object _
        , ByVal pCreatedOn As Object _
        , ByVal pModifiedBy As Object _
        , ByVal pModifiedOn As Object _
        , ByVal pUserId As Object _
        , ByVal pTanggal As Object _
        , ByVal pLatitude As Object _
        , ByVal pLongitude As Object _
        , ByVal pStatus As Object _
        , ByVal pPhoto As Object _
        , ByVal pTanggalBayar As Object _
        , ByVal pNominal As Object _
        , ByVal pKeterangan As Object _
        ) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FProcess_ClaimBonI
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_ClaimBonI
        End If
        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pCreatedBy", SqlDbType.VarChar)
                ' IIf maps Nothing to DBNull.Value, which SqlClient sends as SQL NULL. Any other
                ' value is passed through for SqlClient to convert to VarChar, DateTime or Decimal
                ' as declared.
                cmd.Parameters(0).Value = IIf(pCreatedBy Is Nothing, DBNull.Value, pCreatedBy)
                cmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                cmd.Parameters(1).Value = IIf(pCreatedOn Is Nothing, DBNull.Value, pCreatedOn)
                cmd.Parameters.Add("@pModifiedBy", SqlDbType.VarChar)
                cmd.Parameters(2).Value = IIf(pModifiedBy Is Nothing, DBNull.Value, pModifiedBy)
                cmd.Parameters.Add("@pModifiedOn", SqlDbType.DateTime)
                cmd.Parameters(3).Value = IIf(pModifiedOn Is Nothing, DBNull.Value, pModifiedOn)
                cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                cmd.Parameters(4).Value = IIf(pUserId Is Nothing, DBNull.Value, pUserId)
                cmd.Parameters.Add("@pTanggal", SqlDbType.DateTime)
                cmd.Parameters(5).Value = IIf(pTanggal Is Nothing, DBNull.Value, pTanggal)
                cmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
                cmd.Parameters(6).Value = IIf(pLatitude Is Nothing, DBNull.Value, pLatitude)
                cmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
                cmd.Parameters(7).Value = IIf(pLongitude Is Nothing, DBNull.Value, pLongitude)
                cmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                cmd.Parameters(8).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
                cmd.Parameters.Add("@pPhoto", SqlDbType.VarChar)
                cmd.Parameters(9).Value = IIf(pPhoto Is Nothing, DBNull.Value, pPhoto)
                cmd.Parameters.Add("@pTanggalBayar", SqlDbType.DateTime)
                cmd.Parameters(10).Value = IIf(pTanggalBayar Is Nothing, DBNull.Value, pTanggalBayar)
                cmd.Parameters.Add("@pNominal", SqlDbType.Decimal)
                cmd.Parameters(11).Value = IIf(pNominal Is Nothing, DBNull.Value, pNominal)
                cmd.Parameters.Add("@pKeterangan", SqlDbType.VarChar)
                cmd.Parameters(12).Value = IIf(pKeterangan Is Nothing, DBNull.Value, pKeterangan)
                ' The batch's INSERT yields no result set, so the reader's first result set is the
                ' SELECT of the new row.
                dr = cmd.ExecuteReader(CommandBehaviour) ' LastInsertedID
            Else
                ' Parameters are cleared and re-added by name in the same order as the
                ' own-connection branch, so the positional indexes 0–12 line up in both modes.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pCreatedBy", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pCreatedBy Is Nothing, DBNull.Value, pCreatedBy)
                SqlTransObj.SqlCmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pCreatedOn Is Nothing, DBNull.Value, pCreatedOn)
                SqlTransObj.SqlCmd.Parameters.Add("@pModifiedBy", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pModifiedBy Is Nothing, DBNull.Value, pModifiedBy)
                SqlTransObj.SqlCmd.Parameters.Add("@pModifiedOn", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pModifiedOn Is Nothing, DBNull.Value, pModifiedOn)
                SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pUserId Is Nothing, DBNull.Value, pUserId)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggal", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pTanggal Is Nothing, DBNull.Value, pTanggal)
                SqlTransObj.SqlCmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pLatitude Is Nothing, DBNull.Value, pLatitude)
                SqlTransObj.SqlCmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pLongitude Is Nothing, DBNull.Value, pLongitude)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pPhoto", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pPhoto Is Nothing, DBNull.Value, pPhoto)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalBayar", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pTanggalBayar Is Nothing, DBNull.Value, pTanggalBayar)
                SqlTransObj.SqlCmd.Parameters.Add("@pNominal", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pNominal Is Nothing, DBNull.Value, pNominal)
                SqlTransObj.SqlCmd.Parameters.Add("@pKeterangan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pKeterangan Is Nothing, DBNull.Value, pKeterangan)
                dr = SqlTransObj.SqlCmd.ExecuteReader() ' LastInsertedID
            End If
            ' Normally fills Rows with one row, the inserted one. The result is SUCCESS whether or
            ' not a row came back, unlike the EMPTY/SUCCESS split used by the read methods.
            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        ' Closes the reader only when an exception left it open, since a successful path already
        ' set dr to Nothing.
        If dr IsNot Nothing Then dr.Close()
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Same insert without the read-back. AssignResult still runs, so Rows is cleared and
    ''' IsHasResult is False even when the insert succeeds. Use Insert instead when the new Idx is
    ''' needed.
    ''' </summary>
    Public Function InsertNoSelect(
         ByVal pCreatedBy As Object _
        , ByVal pCreatedOn As Object _
        , ByVal pModifiedBy As Object _
        , ByVal pModifiedOn As Object _
        , ByVal pUserId As Object _
        , ByVal pTanggal As Object _
        , ByVal pLatitude As Object _
        , ByVal pLongitude As Object _
        , ByVal pStatus As Object _
        , ByVal pPhoto As Object _
        , ByVal pTanggalBayar As Object _
        , ByVal pNominal As Object _
        , ByVal pKeterangan As Object _
        ) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FProcess_ClaimBonI_NS
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_ClaimBonI_NS
        End If
        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pCreatedBy", SqlDbType.VarChar)
                cmd.Parameters(0).Value = IIf(pCreatedBy Is Nothing, DBNull.Value, pCreatedBy)
                cmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                cmd.Parameters(1).Value = IIf(pCreatedOn Is Nothing, DBNull.Value, pCreatedOn)
                cmd.Parameters.Add("@pModifiedBy", SqlDbType.VarChar)
                cmd.Parameters(2).Value = IIf(pModifiedBy Is Nothing, DBNull.Value, pModifiedBy)
                cmd.Parameters.Add("@pModifiedOn", SqlDbType.DateTime)
                cmd.Parameters(3).Value = IIf(pModifiedOn Is Nothing, DBNull.Value, pModifiedOn)
                cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                cmd.Parameters(4).Value = IIf(pUserId Is Nothing, DBNull.Value, pUserId)
                cmd.Parameters.Add("@pTanggal", SqlDbType.DateTime)
                cmd.Parameters(5).Value = IIf(pTanggal Is Nothing, DBNull.Value, pTanggal)
                cmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
                cmd.Parameters(6).Value = IIf(pLatitude Is Nothing, DBNull.Value, pLatitude)
                cmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
                cmd.Parameters(7).Value = IIf(pLongitude Is Nothing, DBNull.Value, pLongitude)
                cmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                cmd.Parameters(8).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
                cmd.Parameters.Add("@pPhoto", SqlDbType.VarChar)
                cmd.Parameters(9).Value = IIf(pPhoto Is Nothing, DBNull.Value, pPhoto)
                cmd.Parameters.Add("@pTanggalBayar", SqlDbType.DateTime)
                cmd.Parameters(10).Value = IIf(pTanggalBayar Is Nothing, DBNull.Value, pTanggalBayar)
                cmd.Parameters.Add("@pNominal", SqlDbType.Decimal)
                cmd.Parameters(11).Value = IIf(pNominal Is Nothing, DBNull.Value, pNominal)
                cmd.Parameters.Add("@pKeterangan", SqlDbType.VarChar)
                cmd.Parameters(12).Value = IIf(pKeterangan Is Nothing, DBNull.Value, pKeterangan)
                ' A reader is used even though no rows come back, so both insert methods share the
                ' same clean-up flow.
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pCreatedBy", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pCreatedBy Is Nothing, DBNull.Value, pCreatedBy)
                SqlTransObj.SqlCmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pCreatedOn Is Nothing, DBNull.Value, pCreatedOn)
                SqlTransObj.SqlCmd.Parameters.Add("@pModifiedBy", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pModifiedBy Is Nothing, DBNull.Value, pModifiedBy)
                SqlTransObj.SqlCmd.Parameters.Add("@pModifiedOn", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pModifiedOn Is Nothing, DBNull.Value, pModifiedOn)
                SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pUserId Is Nothing, DBNull.Value, pUserId)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggal", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pTanggal Is Nothing, DBNull.Value, pTanggal)
                SqlTransObj.SqlCmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pLatitude Is Nothing, DBNull.Value, pLatitude)
                SqlTransObj.SqlCmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pLongitude Is Nothing, DBNull.Value, pLongitude)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pPhoto", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pPhoto Is Nothing, DBNull.Value, pPhoto)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalBayar", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pTanggalBayar Is Nothing, DBNull.Value, pTanggalBayar)
                SqlTransObj.SqlCmd.Parameters.Add("@pNominal", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pNominal Is Nothing, DBNull.Value, pNominal)
                SqlTransObj.SqlCmd.Parameters.Add("@pKeterangan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pKeterangan Is Nothing, DBNull.Value, pKeterangan)
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' There is no result set here, so this call only empties Rows.
            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Deletes the row with the given key and keeps a copy of it in Rows. When no row matches, the
    ''' result is still SUCCESS, with IsHasResult False and Rows empty.
    ''' </summary>
    Public Function DeleteByKey(ByVal pIdx As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FProcess_ClaimBonD
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_ClaimBonD
        End If
        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pIdx", SqlDbType.Int)
                cmd.Parameters(0).Value = pIdx
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pIdx", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pIdx
                ' The reader sees the SELECT output of the batch, so it returns the row as it was
                ' before deletion.
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows now holds the deleted row or rows. This is the only record of their values once
            ' the delete has run.
            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Deletes every row matching the raw condition and returns those rows in Rows. The same
    ''' condition text drives both the SELECT and the DELETE, so both statements see the same set of
    ''' rows only if nothing changes between them inside the batch.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = String.Format(FProcess_ClaimBonDF, Filter)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_ClaimBonDF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Removes all rows from the table. It returns SUCCESS with Rows emptied, and the previously
    ''' loaded rows are discarded.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FProcess_ClaimBonT
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_ClaimBonT
        End If
        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' TRUNCATE returns no rows, so AssignResult only clears Rows and reports False.
            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Starts the edit sequence by loading the row for pIdx into UpdateRow, for the caller to
    ''' change before calling Update or UpdateNoSelect. Rows is cleared but not refilled. The result
    ''' is EMPTY when no row matches, SUCCESS when one does, and FAILED on error.
    ''' </summary>
    Public Function BeginUpdate(ByVal pIdx As Integer) As ExecutionResult
        ' pkIdx is stored before the query runs, so it keeps this key even when the lookup finds
        ' nothing or fails. A later Update then targets this key anyway.
        pkIdx = pIdx
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FProcess_ClaimBonSK
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_ClaimBonSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pIdx", SqlDbType.Int)
                cmd.Parameters(0).Value = pIdx
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pIdx", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pIdx
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Rows.Clear()
            ' A fresh object replaces any previous edit state, so fields from an earlier
            ' BeginUpdate never leak into this one.
            UpdateRow = New Process_ClaimBonRow
            ' EMPTY is the default and changes only if the loop body runs at least once.
            Result.Result = RESULTTYPE.EMPTY
            ' If several rows came back, each pass overwrites UpdateRow, so the last row read
            ' wins.
            While dr.Read()
                ' NULL in [Idx] becomes 0, the same value pkIdx uses for "no update pending".
                If dr.IsDBNull(0) Then
                    UpdateRow.Idx = 0
                Else
                    UpdateRow.Idx = CType(dr(0), System.Int32)
                End If
                ' CreatedBy, CreatedOn and UserId are converted without a DBNull check. A NULL in
                ' any of them raises a cast exception, which the Catch reports as FAILED.
                UpdateRow.CreatedBy = CType(dr(1), System.String)
                UpdateRow.CreatedOn = CType(dr(2), System.DateTime?)
                ' IIf turns DBNull into Nothing before CType, so a NULL column leaves the String
                ' or DateTime? field as Nothing.
                UpdateRow.ModifiedBy = CType(IIf(dr.IsDBNull(3), Nothing, dr(3)), System.String)
                UpdateRow.ModifiedOn = CType(IIf(dr.IsDBNull(4), Nothing, dr(4)), System.DateTime?)
                UpdateRow.UserId = CType(dr(5), System.String)
                UpdateRow.Tanggal = CType(IIf(dr.IsDBNull(6), Nothing, dr(6)), System.DateTime?)
                UpdateRow.Latitude = CType(IIf(dr.IsDBNull(7), Nothing, dr(7)), System.String)
                UpdateRow.Longitude = CType(IIf(dr.IsDBNull(8), Nothing, dr(8)), System.String)
                UpdateRow.Status = CType(IIf(dr.IsDBNull(9), Nothing, dr(9)), System.String)
                UpdateRow.Photo = CType(IIf(dr.IsDBNull(10), Nothing, dr(10)), System.String)
                UpdateRow.TanggalBayar = CType(IIf(dr.IsDBNull(11), Nothing, dr(11)), System.DateTime?)
                ' A NULL [Nominal] stays Nothing. Otherwise the stored value is converted to
                ' Double and then to Decimal with CDec, for example 250.5 becomes 250.5D.
                If dr.IsDBNull(12) Then
                    UpdateRow.Nominal = Nothing
                Else
                    UpdateRow.Nominal = CDec(CType(dr(12), System.Double))
                End If
                UpdateRow.Keterangan = CType(IIf(dr.IsDBNull(13), Nothing, dr(13)), System.String)
                ' Set inside the loop, so reaching SUCCESS proves at least one row was read.
                Result.Result = RESULTTYPE.SUCCESS

            End While
            dr.Close()
            dr = Nothing

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Writes UpdateRow back to the row keyed by pkIdx and reads the stored row back into Rows.
    ''' BeginUpdate must run first. Without it pkIdx is 0, and a fresh ExecutionResult is returned
    ''' with no SQL executed and LastExecutionResult unchanged.
    ''' </summary>
    Public Function Update() As ExecutionResult
        If pkIdx = 0 Then Return New ExecutionResult

        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FProcess_ClaimBonU
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_ClaimBonU
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' On the own-connection path this first reloads Rows and LastExecutionResult for
                ' pkIdx through a separate connection. The shared path skips this step.
                ' AssignResult below replaces Rows again either way.
                GetDataByKey(pkIdx)
                ' @pkIdx is the WHERE key and must sit at index 0, because the values below are
                ' assigned by position.
                cmd.Parameters.Add("@pkIdx", SqlDbType.Int)
                cmd.Parameters(0).Value = pkIdx
                cmd.Parameters.Add("@ppkIdx", SqlDbType.Int)
                cmd.Parameters(1).Value = UpdateRow.Idx
                cmd.Parameters.Add("@pCreatedBy", SqlDbType.VarChar)
                ' CreatedBy, CreatedOn and UserId are assigned directly, without the
                ' Nothing-to-DBNull mapping used for the other columns.
                cmd.Parameters(2).Value = UpdateRow.CreatedBy
                cmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                cmd.Parameters(3).Value = UpdateRow.CreatedOn
                cmd.Parameters.Add("@pModifiedBy", SqlDbType.VarChar)
                ' Columns that BeginUpdate may have loaded as Nothing are mapped back to
                ' DBNull.Value, so a NULL read in stays NULL on write.
                cmd.Parameters(4).Value = IIf(UpdateRow.ModifiedBy Is Nothing, DBNull.Value, UpdateRow.ModifiedBy)
                cmd.Parameters.Add("@pModifiedOn", SqlDbType.DateTime)
                cmd.Parameters(5).Value = IIf(UpdateRow.ModifiedOn Is Nothing, DBNull.Value, UpdateRow.ModifiedOn)
                cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                cmd.Parameters(6).Value = UpdateRow.UserId
                cmd.Parameters.Add("@pTanggal", SqlDbType.DateTime)
                cmd.Parameters(7).Value = IIf(UpdateRow.Tanggal Is Nothing, DBNull.Value, UpdateRow.Tanggal)
                cmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
                cmd.Parameters(8).Value = IIf(UpdateRow.Latitude Is Nothing, DBNull.Value, UpdateRow.Latitude)
                cmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
                cmd.Parameters(9).Value = IIf(UpdateRow.Longitude Is Nothing, DBNull.Value, UpdateRow.Longitude)
                cmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                cmd.Parameters(10).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
                cmd.Parameters.Add("@pPhoto", SqlDbType.VarChar)
                cmd.Parameters(11).Value = IIf(UpdateRow.Photo Is Nothing, DBNull.Value, UpdateRow.Photo)
                cmd.Parameters.Add("@pTanggalBayar", SqlDbType.DateTime)
                cmd.Parameters(12).Value = IIf(UpdateRow.TanggalBayar Is Nothing, DBNull.Value, UpdateRow.TanggalBayar)
                cmd.Parameters.Add("@pNominal", SqlDbType.Decimal)
                cmd.Parameters(13).Value = IIf(UpdateRow.Nominal Is Nothing, DBNull.Value, UpdateRow.Nominal)
                cmd.Parameters.Add("@pKeterangan", SqlDbType.VarChar)
                cmd.Parameters(14).Value = IIf(UpdateRow.Keterangan Is Nothing, DBNull.Value, UpdateRow.Keterangan)

                ' The reader returns the result of the trailing SELECT, which is the row after the
                ' update.
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkIdx", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkIdx
                SqlTransObj.SqlCmd.Parameters.Add("@ppkIdx", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.Idx
                SqlTransObj.SqlCmd.Parameters.Add("@pCreatedBy", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.CreatedBy
                SqlTransObj.SqlCmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.CreatedOn
                SqlTransObj.SqlCmd.Parameters.Add("@pModifiedBy", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.ModifiedBy Is Nothing, DBNull.Value, UpdateRow.ModifiedBy)
                SqlTransObj.SqlCmd.Parameters.Add("@pModifiedOn", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.ModifiedOn Is Nothing, DBNull.Value, UpdateRow.ModifiedOn)
                SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = UpdateRow.UserId
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggal", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.Tanggal Is Nothing, DBNull.Value, UpdateRow.Tanggal)
                SqlTransObj.SqlCmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.Latitude Is Nothing, DBNull.Value, UpdateRow.Latitude)
                SqlTransObj.SqlCmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.Longitude Is Nothing, DBNull.Value, UpdateRow.Longitude)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
                SqlTransObj.SqlCmd.Parameters.Add("@pPhoto", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.Photo Is Nothing, DBNull.Value, UpdateRow.Photo)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalBayar", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.TanggalBayar Is Nothing, DBNull.Value, UpdateRow.TanggalBayar)
                SqlTransObj.SqlCmd.Parameters.Add("@pNominal", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.Nominal Is Nothing, DBNull.Value, UpdateRow.Nominal)
                SqlTransObj.SqlCmd.Parameters.Add("@pKeterangan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.Keterangan Is Nothing, DBNull.Value, UpdateRow.Keterangan)

                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows ends up holding the row with its new values. IsHasResult is False if the key no
            ' longer matches any row.
            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        ' Runs after the Try so that a reader left open by a failure is still closed.
        If dr IsNot Nothing Then dr.Close()
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Same write-back as Update without the trailing SELECT, so Rows ends empty and IsHasResult
    ''' False on success. The pkIdx guard behaves the same way and returns early when BeginUpdate
    ''' has not set a key.
    ''' </summary>
    Public Function UpdateNoSelect() As ExecutionResult
        If pkIdx = 0 Then Return New ExecutionResult

        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FProcess_ClaimBonU_NS
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_ClaimBonU_NS
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' As in Update, the own-connection path reloads Rows for pkIdx before writing, and
                ' the shared path does not.
                GetDataByKey(pkIdx)
                cmd.Parameters.Add("@pkIdx", SqlDbType.Int)
                cmd.Parameters(0).Value = pkIdx
                cmd.Parameters.Add("@ppkIdx", SqlDbType.Int)
                cmd.Parameters(1).Value = UpdateRow.Idx
                cmd.Parameters.Add("@pCreatedBy", SqlDbType.VarChar)
                cmd.Parameters(2).Value = UpdateRow.CreatedBy
                cmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                cmd.Parameters(3).Value = UpdateRow.CreatedOn
                cmd.Parameters.Add("@pModifiedBy", SqlDbType.VarChar)
                cmd.Parameters(4).Value = IIf(UpdateRow.ModifiedBy Is Nothing, DBNull.Value, UpdateRow.ModifiedBy)
                cmd.Parameters.Add("@pModifiedOn", SqlDbType.DateTime)
                cmd.Parameters(5).Value = IIf(UpdateRow.ModifiedOn Is Nothing, DBNull.Value, UpdateRow.ModifiedOn)
                cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                cmd.Parameters(6).Value = UpdateRow.UserId
                cmd.Parameters.Add("@pTanggal", SqlDbType.DateTime)
                cmd.Parameters(7).Value = IIf(UpdateRow.Tanggal Is Nothing, DBNull.Value, UpdateRow.Tanggal)
                cmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
                cmd.Parameters(8).Value = IIf(UpdateRow.Latitude Is Nothing, DBNull.Value, UpdateRow.Latitude)
                cmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
                cmd.Parameters(9).Value = IIf(UpdateRow.Longitude Is Nothing, DBNull.Value, UpdateRow.Longitude)
                cmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                cmd.Parameters(10).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
                cmd.Parameters.Add("@pPhoto", SqlDbType.VarChar)
                cmd.Parameters(11).Value = IIf(UpdateRow.Photo Is Nothing, DBNull.Value, UpdateRow.Photo)
                cmd.Parameters.Add("@pTanggalBayar", SqlDbType.DateTime)
                cmd.Parameters(12).Value = IIf(UpdateRow.TanggalBayar Is Nothing, DBNull.Value, UpdateRow.TanggalBayar)
                cmd.Parameters.Add("@pNominal", SqlDbType.Decimal)
                cmd.Parameters(13).Value = IIf(UpdateRow.Nominal Is Nothing, DBNull.Value, UpdateRow.Nominal)
                cmd.Parameters.Add("@pKeterangan", SqlDbType.VarChar)
                cmd.Parameters(14).Value = IIf(UpdateRow.Keterangan Is Nothing, DBNull.Value, UpdateRow.Keterangan)

                ' A reader is used for a statement that returns no rows, so the clean-up flow
                ' stays the same as for the other methods.
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkIdx", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkIdx
                SqlTransObj.SqlCmd.Parameters.Add("@ppkIdx", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.Idx
                SqlTransObj.SqlCmd.Parameters.Add("@pCreatedBy", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.CreatedBy
                SqlTransObj.SqlCmd.Parameters.Add("@pCreatedOn", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.CreatedOn
                SqlTransObj.SqlCmd.Parameters.Add("@pModifiedBy", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.ModifiedBy Is Nothing, DBNull.Value, UpdateRow.ModifiedBy)
                SqlTransObj.SqlCmd.Parameters.Add("@pModifiedOn", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.ModifiedOn Is Nothing, DBNull.Value, UpdateRow.ModifiedOn)
                SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = UpdateRow.UserId
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggal", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.Tanggal Is Nothing, DBNull.Value, UpdateRow.Tanggal)
                SqlTransObj.SqlCmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.Latitude Is Nothing, DBNull.Value, UpdateRow.Latitude)
                SqlTransObj.SqlCmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.Longitude Is Nothing, DBNull.Value, UpdateRow.Longitude)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
                SqlTransObj.SqlCmd.Parameters.Add("@pPhoto", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.Photo Is Nothing, DBNull.Value, UpdateRow.Photo)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalBayar", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.TanggalBayar Is Nothing, DBNull.Value, UpdateRow.TanggalBayar)
                SqlTransObj.SqlCmd.Parameters.Add("@pNominal", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.Nominal Is Nothing, DBNull.Value, UpdateRow.Nominal)
                SqlTransObj.SqlCmd.Parameters.Add("@pKeterangan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.Keterangan Is Nothing, DBNull.Value, UpdateRow.Keterangan)

                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' With no result set, this only clears Rows.
            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Applies a raw SET list to every row matching a raw condition and returns those rows as they
    ''' were before the change. For example, Filter "[Idx] = 5" and SetValues "[Status] = 'X'" run
    ''' "SELECT ... WHERE [Idx] = 5; UPDATE [Process_ClaimBon] SET [Status] = 'X' WHERE [Idx] = 5;".
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            ' Filter fills both {0} slots and SetValues fills {1}. Both are inserted as text, so
            ' quoting values inside them is up to the caller.
            cmd.CommandText = String.Format(FProcess_ClaimBonUF, Filter, SetValues)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_ClaimBonUF, Filter, SetValues)
        End If
        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows holds the matched rows with their values from before the update, because the
            ' SELECT runs first.
            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Sends every row staged in InsertRow to the table in one SqlBulkCopy operation and clears the
    ''' staging list after success. It returns SUCCESS or FAILED, but never EMPTY, and does not
    ''' touch Rows. An empty InsertRow still runs the copy with zero rows.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As New ExecutionResult
        Try
            Dim table As DataTable = New DataTable("Process_ClaimBon")

            ' Columns are added without types, so each DataColumn holds strings. SqlBulkCopy
            ' converts them to the destination column types while writing.
            table.Columns.Add("Idx")
            table.Columns.Add("CreatedBy")
            table.Columns.Add("CreatedOn")
            table.Columns.Add("ModifiedBy")
            table.Columns.Add("ModifiedOn")
            table.Columns.Add("UserId")
            table.Columns.Add("Tanggal")
            table.Columns.Add("Latitude")
            table.Columns.Add("Longitude")
            table.Columns.Add("Status")
            table.Columns.Add("Photo")
            table.Columns.Add("TanggalBayar")
            table.Columns.Add("Nominal")
            table.Columns.Add("Keterangan")

            ' Each staged row's RowArray fills one table row positionally. Its items must line up
            ' with the fourteen columns declared above.
            For Each row As Process_ClaimBonRow In InsertRow
                table.Rows.Add(row.RowArray)
            Next

            ' No ColumnMappings are set, so SqlBulkCopy matches these columns to the table's
            ' columns by ordinal position. Adding or reordering a column here or in the table
            ' shifts every value after it.
            If SqlTransObj Is Nothing Then
                ' The Using blocks close the connection and release the bulk copy even when
                ' WriteToServer throws.
                Using cCon As New SqlConnection(ConnectionString)
                    cCon.Open()
                    Using cBulk As New SqlBulkCopy(cCon)
                        cBulk.DestinationTableName = "Process_ClaimBon"
                        cBulk.WriteToServer(table)
                    End Using
                    table.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Passing the shared connection and its transaction makes the copy part of that
                ' transaction. SqlBulkCopyOptions.Default does not include KeepIdentity.
                Using cBulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    cBulk.DestinationTableName = "Process_ClaimBon"
                    cBulk.WriteToServer(table)
                End Using
                table.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only when the copy did not throw. After a failure, the staged rows stay in
            ' InsertRow so they can be retried or inspected.
            InsertRow.Clear()
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Reports whether a row with key pIdx exists by running GetDataByKey. As a side effect, Rows
    ''' and LastExecutionResult are replaced by that lookup.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pIdx As Integer) As Boolean
        Try
            If GetDataByKey(pIdx).IsHasResult Then
                Return True
            End If
            Return False
        Catch ex As Exception
            ' Throw rethrows without resetting the stack trace. This only matters for exceptions
            ' GetDataByKey lets escape, such as a failure to open the connection.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shared reader-to-Rows mapper used by every query method except BeginUpdate. It reads only
    ''' the reader's current result set, by column ordinals 0–13, so each SELECT feeding it must
    ''' list columns in the order of FProcess_ClaimBonSA. It returns True when at least one row was
    ''' added.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        ' Clearing first means a statement with no result set, such as TRUNCATE or an insert
        ' without SELECT, leaves Rows empty instead of keeping old data.
        Rows.Clear()
        While Dr.Read()
            Dim row As New Process_ClaimBonRow
            If Dr.IsDBNull(0) Then
                row.Idx = 0
            Else
                row.Idx = CType(Dr(0), System.Int32)
            End If
            ' CreatedBy, CreatedOn and UserId are cast without DBNull checks. A NULL in them
            ' throws, and the calling method turns that into FAILED, with Rows partly filled up to
            ' the failing row.
            row.CreatedBy = CType(Dr(1), System.String)
            row.CreatedOn = CType(Dr(2), System.DateTime?)
            ' IIf turns DBNull into Nothing first, so NULL columns become Nothing in String or
            ' DateTime? fields.
            row.ModifiedBy = CType(IIf(Dr.IsDBNull(3), Nothing, Dr(3)), System.String)
            row.ModifiedOn = CType(IIf(Dr.IsDBNull(4), Nothing, Dr(4)), System.DateTime?)
            row.UserId = CType(Dr(5), System.String)
            row.Tanggal = CType(IIf(Dr.IsDBNull(6), Nothing, Dr(6)), System.DateTime?)
            row.Latitude = CType(IIf(Dr.IsDBNull(7), Nothing, Dr(7)), System.String)
            row.Longitude = CType(IIf(Dr.IsDBNull(8), Nothing, Dr(8)), System.String)
            row.Status = CType(IIf(Dr.IsDBNull(9), Nothing, Dr(9)), System.String)
            row.Photo = CType(IIf(Dr.IsDBNull(10), Nothing, Dr(10)), System.String)
            row.TanggalBayar = CType(IIf(Dr.IsDBNull(11), Nothing, Dr(11)), System.DateTime?)
            ' [Nominal] goes through Double before CDec. For example, a stored 1000 becomes 1000D,
            ' and NULL stays Nothing.
            If Dr.IsDBNull(12) Then
                row.Nominal = Nothing
            Else
                row.Nominal = CDec(CType(Dr(12), System.Double))
            End If
            row.Keterangan = CType(IIf(Dr.IsDBNull(13), Nothing, Dr(13)), System.String)
            Rows.Add(row)
        End While
        ' For example, a three-row result gives True, and an INSERT without SELECT gives False.
        Return (Rows.Count > 0)
    End Function

End Class
