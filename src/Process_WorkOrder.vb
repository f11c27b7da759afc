Option Strict Off
Imports System.Data.SqlClient

''' <summary>
''' Wraps reads and writes on the Process_WorkOrder table. Each method either opens its own
''' connection from ConnectionString or reuses the command held by a SqlTrans object. Rows read back
''' land in Rows, and the outcome of the last call is kept in LastExecutionResult.
''' </summary>
Public Class Process_WorkOrder
    ''' <summary>
    ''' Used only when the object was built with the string constructor. Each method then creates,
    ''' opens and closes a fresh SqlConnection with it, so no connection outlives a single call.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the own-connection path. With the default CloseConnection,
    ''' closing the reader also closes that connection. The transaction path ignores this field, so
    ''' the shared connection stays open for later calls.
    ''' </summary>
    Public CommandBehaviour As System.Data.CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of every method that runs a command, whether it succeeds or fails.
    ''' Update's early exit, when no key has been stored, leaves it unchanged.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Refilled from scratch by AssignResult on every command, including Insert, DeleteByKey,
    ''' DeleteFilter, Update and UpdateFilter, because their batches contain a SELECT. BeginUpdate
    ''' empties it and fills UpdateRow instead.
    ''' </summary>
    Public Rows As New List(Of Process_WorkOrderRow)
    ''' <summary>
    ''' Working copy for the BeginUpdate/Update pair. BeginUpdate loads the stored row here, the
    ''' caller edits its fields, and Update writes every field back, mapping Nothing to NULL.
    ''' </summary>
    Public UpdateRow As New Process_WorkOrderRow
    ''' <summary>
    ''' Queue of rows for BulkInsert. It is cleared only after a copy succeeds, so after a failure
    ''' the same rows are still queued.
    ''' </summary>
    Public InsertRow As New List(Of Process_WorkOrderRow)

    ''' <summary>
    ''' Pairs of raw column name and display name. PrepareNewColName rebuilds it each time
    ''' Process_WorkOrderDataTable is read.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)

    Public ReadOnly Property Row() As Process_WorkOrderRow
        Get
            ' Returns the first loaded row. The List indexer throws ArgumentOutOfRangeException
            ' when the last read returned no rows, so check RowCount or the result type first.
            Return Rows(0)
        End Get
    End Property

    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new DataTable on every read, so changes made to a returned table never flow back
    ''' into Rows. Column names and types mirror the 19 selected columns in the same order.
    ''' </summary>
    Public ReadOnly Property Process_WorkOrderDataTable() As DataTable
        Get
            Dim mDT As New DataTable("Process_WorkOrder")
            With mDT.Columns
                .Add("KodePerintahKerja", GetType(System.String))
                .Add("TanggalJam", GetType(System.DateTime))
                .Add("KodeBus", GetType(System.String))
                .Add("Kilometer", GetType(System.Decimal))
                .Add("KodeMekanik", GetType(System.String))
                .Add("JenisPekerjaan", GetType(System.String))
                .Add("PemberiOrder", GetType(System.String))
                .Add("PenerimaOrder", GetType(System.String))
                .Add("TanggalJamTunda1", GetType(System.DateTime))
                .Add("TanggalJamTunda2", GetType(System.DateTime))
                .Add("CatatanTunda", GetType(System.String))
                .Add("TanggalJamSelesai", GetType(System.DateTime))
                .Add("CatatanSelesai", GetType(System.String))
                .Add("Status", GetType(System.String))
                .Add("CB", GetType(System.String))
                .Add("CO", GetType(System.DateTime))
                .Add("MB", GetType(System.String))
                .Add("MO", GetType(System.DateTime))
                .Add("KodeLaporan", GetType(System.String))
            End With
            For Each R As Process_WorkOrderRow In Rows
                ' The positional arguments must follow the column order declared above. Adding or
                ' moving a column means changing both lists together.
                mDT.Rows.Add(R.KodePerintahKerja, R.TanggalJam, R.KodeBus, R.Kilometer, R.KodeMekanik, R.JenisPekerjaan, R.PemberiOrder, R.PenerimaOrder, R.TanggalJamTunda1, R.TanggalJamTunda2, R.CatatanTunda, R.TanggalJamSelesai, R.CatatanSelesai, R.Status, R.CB, R.CO, R.MB, R.MO, R.KodeLaporan)
            Next
            ' The list is rebuilt right before the rename, so it always holds exactly one pair per
            ' column, however often the property is read.
            PrepareNewColName()
            ' Hands the typed table and the name pairs to Common.ReplaceColumnName and returns
            ' whatever that call produces.
            Return Common.ReplaceColumnName(mDT, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Clears the list first; without that, every read of the table property would append another
    ''' 19 pairs. Each pair keeps the raw name and adds a spaced form, for example TanggalJamTunda1
    ''' is paired with "Tanggal Jam Tunda1".
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodePerintahKerja", "Kode Perintah Kerja"))
        SubColNameList.Add(New SubsColName("TanggalJam", "Tanggal Jam"))
        SubColNameList.Add(New SubsColName("KodeBus", "Kode Bus"))
        SubColNameList.Add(New SubsColName("Kilometer", "Kilometer"))
        SubColNameList.Add(New SubsColName("KodeMekanik", "Kode Mekanik"))
        SubColNameList.Add(New SubsColName("JenisPekerjaan", "Jenis Pekerjaan"))
        SubColNameList.Add(New SubsColName("PemberiOrder", "Pemberi Order"))
        SubColNameList.Add(New SubsColName("PenerimaOrder", "Penerima Order"))
        SubColNameList.Add(New SubsColName("TanggalJamTunda1", "Tanggal Jam Tunda1"))
        SubColNameList.Add(New SubsColName("TanggalJamTunda2", "Tanggal Jam Tunda2"))
        SubColNameList.Add(New SubsColName("CatatanTunda", "Catatan Tunda"))
        SubColNameList.Add(New SubsColName("TanggalJamSelesai", "Tanggal Jam Selesai"))
        SubColNameList.Add(New SubsColName("CatatanSelesai", "Catatan Selesai"))
        SubColNameList.Add(New SubsColName("Status", "Status"))
        ' The two-letter names CB, CO, MB and MO just get a space between their letters.
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
        SubColNameList.Add(New SubsColName("KodeLaporan", "Kode Laporan"))
    End Sub

    ''' <summary>
    ''' Leaves SqlTransObj as Nothing, which sends every method down the branch that opens and
    ''' closes its own connection.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Once set, every method runs on SqlTransObj.SqlCmd instead of its own command. That shared
    ''' command's text, timeout and parameters are overwritten by each call, so calls on it must not
    ''' overlap. These methods never close or dispose it, leaving that to the owner of the SqlTrans
    ''' object.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Key captured by BeginUpdate and used by Update in its WHERE clause. After a successful
    ''' Update it becomes the row's new key, so a second Update targets the same, possibly renamed,
    ''' row.
    ''' </summary>
    Private pkKodePerintahKerja As String = Nothing

    ''' <summary>
    ''' The 19 columns appear in a fixed order that AssignResult and BeginUpdate read by ordinal (0
    ''' to 18). Reordering the SELECT without changing those readers shifts every field.
    ''' </summary>
    Private FProcess_WorkOrderSA As String = "SELECT [KodePerintahKerja], [TanggalJam], [KodeBus], [Kilometer], [KodeMekanik], [JenisPekerjaan], [PemberiOrder], [PenerimaOrder], [TanggalJamTunda1], [TanggalJamTunda2], [CatatanTunda], [TanggalJamSelesai], [CatatanSelesai], [Status], [CB], [CO], [MB], [MO], [KodeLaporan] FROM [Process_WorkOrder];"
    ''' <summary>
    ''' Loads every row of the table into Rows. The result is EMPTY when the table has no rows,
    ''' SUCCESS otherwise, and FAILED with the exception message when the command throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        ' Sets up the command before the Try. An exception from Connection.Open therefore leaves
        ' the method instead of becoming a FAILED result.
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            ' Both paths take their timeout from Common.CommandTimeout, so one setting governs
            ' every command in this class.
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_WorkOrderSA
            SqlCmd.Connection.Open()
        Else
            ' Repoints the shared transaction command at this query. Whatever text the previous
            ' call left there is replaced here.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_WorkOrderSA
        End If
        Try

            If SqlTransObj Is Nothing Then
                ' On this path CloseConnection is in effect, so closing the reader also closes the
                ' connection opened above.
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command may still carry parameters from an earlier Insert or Update.
                ' Clearing them keeps stale values from being sent with a query that declares
                ' none.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' AssignResult replaces Rows and returns True only when at least one row was read.
            ' That flag becomes IsHasResult.
            R.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            ' The result type follows the row count. Zero rows gives EMPTY, and one or more, for
            ' example 3, gives SUCCESS.
            If Rows.Count = 0 Then
                R.Result = RESULTTYPE.EMPTY
            Else
                R.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' The reader may still be open if mapping a row threw, for example when column 0 held
            ' NULL. Closing it here also releases the connection on the own-connection path.
            If SqlDr IsNot Nothing Then SqlDr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try

        ' Runs after the Try on both success and failure, so the private connection is closed and
        ' the command disposed either way. The transaction command is left untouched for later
        ' calls.
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = R
        Return R
    End Function

    ''' <summary>
    ''' Lookup by KodePerintahKerja through a VarChar parameter. It is reused by GetDataByKey and
    ''' BeginUpdate.
    ''' </summary>
    Private FProcess_WorkOrderSK As String = "SELECT [KodePerintahKerja], [TanggalJam], [KodeBus], [Kilometer], [KodeMekanik], [JenisPekerjaan], [PemberiOrder], [PenerimaOrder], [TanggalJamTunda1], [TanggalJamTunda2], [CatatanTunda], [TanggalJamSelesai], [CatatanSelesai], [Status], [CB], [CO], [MB], [MO], [KodeLaporan] FROM [Process_WorkOrder] WHERE [KodePerintahKerja] = @pKodePerintahKerja;"
    ''' <summary>
    ''' Same flow as GetData, restricted to one key. Rows ends up holding the rows whose
    ''' KodePerintahKerja equals the argument, and the result is EMPTY when none match.
    ''' </summary>
    Public Function GetDataByKey(ByVal pKodePerintahKerja As String) As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_WorkOrderSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_WorkOrderSK
        End If
        Try

            If SqlTransObj Is Nothing Then
                ' A fresh command starts with no parameters, so index 0 is the one just added.
                SqlCmd.Parameters.Add("@pKodePerintahKerja", SqlDbType.VarChar)
                SqlCmd.Parameters(0).Value = pKodePerintahKerja
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clearing first is what makes index 0 refer to the parameter added on the next
                ' line rather than one left by a previous call.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerintahKerja", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodePerintahKerja
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            R.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            If Rows.Count = 0 Then
                R.Result = RESULTTYPE.EMPTY
            Else
                R.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = R
        Return R
    End Function

    ''' <summary>
    ''' {0} is replaced with the caller's text as is, so Filter must be a complete SQL condition.
    ''' For example, Filter "[KodeBus] = 'B1'" yields "... FROM [Process_WorkOrder] WHERE [KodeBus]
    ''' = 'B1';". An empty Filter leaves "WHERE ;", which the server rejects, and the call returns
    ''' FAILED.
    ''' </summary>
    Private FProcess_WorkOrderSAF As String = "SELECT [KodePerintahKerja], [TanggalJam], [KodeBus], [Kilometer], [KodeMekanik], [JenisPekerjaan], [PemberiOrder], [PenerimaOrder], [TanggalJamTunda1], [TanggalJamTunda2], [CatatanTunda], [TanggalJamSelesai], [CatatanSelesai], [Status], [CB], [CO], [MB], [MO], [KodeLaporan] FROM [Process_WorkOrder] WHERE {0};"
    ''' <summary>
    ''' Same read flow as GetData, but over rows matching a caller-written condition. The condition
    ''' goes into the text, not into parameters.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FProcess_WorkOrderSAF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_WorkOrderSAF, Filter)
        End If
        Try

            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' No parameters are bound here, so any @name written inside Filter would have no
                ' value on this path either.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            R.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            If Rows.Count = 0 Then
                R.Result = RESULTTYPE.EMPTY
            Else
                R.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = R
        Return R
    End Function

    ''' <summary>
    ''' {1} is the row count and {0} the condition. The query has no ORDER BY, so this text alone
    ''' does not fix which of the matching rows are returned.
    ''' </summary>
    Private FProcess_WorkOrderSAFTOPN As String = "SELECT TOP {1} [KodePerintahKerja], [TanggalJam], [KodeBus], [Kilometer], [KodeMekanik], [JenisPekerjaan], [PemberiOrder], [PenerimaOrder], [TanggalJamTunda1], [TanggalJamTunda2], [CatatanTunda], [TanggalJamSelesai], [CatatanSelesai], [Status], [CB], [CO], [MB], [MO], [KodeLaporan] FROM [Process_WorkOrder] WHERE {0};"
    ''' <summary>
    ''' Same as GetDataFilter but capped at NumberOfRows rows. For example, 5 yields "SELECT TOP 5
    ''' ...". Zero returns no rows, so the result is EMPTY, and a negative count is rejected by the
    ''' server, so it is FAILED.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FProcess_WorkOrderSAFTOPN, Filter, NumberOfRows)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_WorkOrderSAFTOPN, Filter, NumberOfRows)
        End If
        Try

            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            R.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            If Rows.Count = 0 Then
                R.Result = RESULTTYPE.EMPTY
            Else
                R.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = R
        Return R
    End Function

    ''' <summary>
    ''' Inserts one row, then selects it back by the same key within the same batch. The reader
    ''' therefore returns the row as stored, and AssignResult puts it in Rows.
    ''' </summary>
    Private FProcess_WorkOrderI As String = "INSERT INTO [Process_WorkOrder] ([KodePerintahKerja], [TanggalJam], [KodeBus], [Kilometer], [KodeMekanik], [JenisPekerjaan], [PemberiOrder], [PenerimaOrder], [TanggalJamTunda1], [TanggalJamTunda2], [CatatanTunda], [TanggalJamSelesai], [CatatanSelesai], [Status], [CB], [CO], [MB], [MO], [KodeLaporan]) VALUES (@pKodePerintahKerja, @pTanggalJam, @pKodeBus, @pKilometer, @pKodeMekanik, @pJenisPekerjaan, @pPemberiOrder, @pPenerimaOrder, @pTanggalJamTunda1, @pTanggalJamTunda2, @pCatatanTunda, @pTanggalJamSelesai, @pCatatanSelesai, @pStatus, @pCB, @pCO, @pMB, @pMO, @pKodeLaporan); SELECT [KodePerintahKerja], [TanggalJam], [KodeBus], [Kilometer], [KodeMekanik], [JenisPekerjaan], [PemberiOrder], [PenerimaOrder], [TanggalJamTunda1], [TanggalJamTunda2], [CatatanTunda], [TanggalJamSelesai], [CatatanSelesai], [Status], [CB], [CO], [MB], [MO], [KodeLaporan] FROM [Process_WorkOrder] WHERE [KodePerintahKerja] = @pKodePerintahKerja;"
    ''' <summary>
    ''' Parameters are typed Object so a caller can pass Nothing for any column. Each Nothing is
    ''' sent as DBNull.Value and stored as NULL. Other values are converted to the declared
    ''' SqlDbType when the command runs.
    ''' </summary>
    Public Function Insert(ByVal pKodePerintahKerja As Object, ByVal pTanggalJam As Object, ByVal pKodeBus As Object, ByVal pKilometer As Object, ByVal pKodeMekanik As Object, ByVal pJenisPekerjaan As Object, ByVal pPemberiOrder As Object, ByVal pPenerimaOrder As Object, ByVal pTanggalJamTunda1 As Object, ByVal pTanggalJamTunda2 As Object, ByVal pCatatanTunda As Object, ByVal pTanggalJamSelesai As Object, ByVal pCatatanSelesai As Object, ByVal pStatus As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object, ByVal pKodeLaporan As Object) As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_WorkOrderI
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_WorkOrderI
        End If
        Try

            ' Values are set by position right after each Add. Inserting a new parameter in the
            ' middle of this list means renumbering every index below it. The SQL binds by the @
            ' names, not by position.
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pKodePerintahKerja", SqlDbType.VarChar)
                ' IIf evaluates both branches, which is harmless here because neither has side
                ' effects. Only a reference that is Nothing becomes NULL; any other value is sent
                ' unchanged.
                SqlCmd.Parameters(0).Value = IIf(pKodePerintahKerja Is Nothing, DBNull.Value, pKodePerintahKerja)
                SqlCmd.Parameters.Add("@pTanggalJam", SqlDbType.DateTime)
                SqlCmd.Parameters(1).Value = IIf(pTanggalJam Is Nothing, DBNull.Value, pTanggalJam)
                SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                SqlCmd.Parameters(2).Value = IIf(pKodeBus Is Nothing, DBNull.Value, pKodeBus)
                SqlCmd.Parameters.Add("@pKilometer", SqlDbType.Decimal)
                SqlCmd.Parameters(3).Value = IIf(pKilometer Is Nothing, DBNull.Value, pKilometer)
                SqlCmd.Parameters.Add("@pKodeMekanik", SqlDbType.VarChar)
                SqlCmd.Parameters(4).Value = IIf(pKodeMekanik Is Nothing, DBNull.Value, pKodeMekanik)
                SqlCmd.Parameters.Add("@pJenisPekerjaan", SqlDbType.VarChar)
                SqlCmd.Parameters(5).Value = IIf(pJenisPekerjaan Is Nothing, DBNull.Value, pJenisPekerjaan)
                SqlCmd.Parameters.Add("@pPemberiOrder", SqlDbType.VarChar)
                SqlCmd.Parameters(6).Value = IIf(pPemberiOrder Is Nothing, DBNull.Value, pPemberiOrder)
                SqlCmd.Parameters.Add("@pPenerimaOrder", SqlDbType.VarChar)
                SqlCmd.Parameters(7).Value = IIf(pPenerimaOrder Is Nothing, DBNull.Value, pPenerimaOrder)
                SqlCmd.Parameters.Add("@pTanggalJamTunda1", SqlDbType.DateTime)
                SqlCmd.Parameters(8).Value = IIf(pTanggalJamTunda1 Is Nothing, DBNull.Value, pTanggalJamTunda1)
                SqlCmd.Parameters.Add("@pTanggalJamTunda2", SqlDbType.DateTime)
                SqlCmd.Parameters(9).Value = IIf(pTanggalJamTunda2 Is Nothing, DBNull.Value, pTanggalJamTunda2)
                SqlCmd.Parameters.Add("@pCatatanTunda", SqlDbType.VarChar)
                SqlCmd.Parameters(10).Value = IIf(pCatatanTunda Is Nothing, DBNull.Value, pCatatanTunda)
                SqlCmd.Parameters.Add("@pTanggalJamSelesai", SqlDbType.DateTime)
                SqlCmd.Parameters(11).Value = IIf(pTanggalJamSelesai Is Nothing, DBNull.Value, pTanggalJamSelesai)
                SqlCmd.Parameters.Add("@pCatatanSelesai", SqlDbType.VarChar)
                SqlCmd.Parameters(12).Value = IIf(pCatatanSelesai Is Nothing, DBNull.Value, pCatatanSelesai)
                SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlCmd.Parameters(13).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
                SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlCmd.Parameters(14).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlCmd.Parameters(15).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlCmd.Parameters(16).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlCmd.Parameters(17).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlCmd.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                SqlCmd.Parameters(18).Value = IIf(pKodeLaporan Is Nothing, DBNull.Value, pKodeLaporan)
                ' ExecuteReader is used even though the batch starts with an INSERT. The INSERT
                ' yields no result set, so the reader's first result is the trailing SELECT.
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Parameters are rebuilt from empty so indexes 0 to 18 line up with the Adds below
                ' on the shared command.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerintahKerja", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodePerintahKerja Is Nothing, DBNull.Value, pKodePerintahKerja)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJam", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTanggalJam Is Nothing, DBNull.Value, pTanggalJam)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodeBus Is Nothing, DBNull.Value, pKodeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pKilometer", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pKilometer Is Nothing, DBNull.Value, pKilometer)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeMekanik", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pKodeMekanik Is Nothing, DBNull.Value, pKodeMekanik)
                SqlTransObj.SqlCmd.Parameters.Add("@pJenisPekerjaan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pJenisPekerjaan Is Nothing, DBNull.Value, pJenisPekerjaan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPemberiOrder", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pPemberiOrder Is Nothing, DBNull.Value, pPemberiOrder)
                SqlTransObj.SqlCmd.Parameters.Add("@pPenerimaOrder", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pPenerimaOrder Is Nothing, DBNull.Value, pPenerimaOrder)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamTunda1", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pTanggalJamTunda1 Is Nothing, DBNull.Value, pTanggalJamTunda1)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamTunda2", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pTanggalJamTunda2 Is Nothing, DBNull.Value, pTanggalJamTunda2)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatanTunda", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pCatatanTunda Is Nothing, DBNull.Value, pCatatanTunda)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamSelesai", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pTanggalJamSelesai Is Nothing, DBNull.Value, pTanggalJamSelesai)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatanSelesai", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pCatatanSelesai Is Nothing, DBNull.Value, pCatatanSelesai)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(pKodeLaporan Is Nothing, DBNull.Value, pKodeLaporan)
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' IsHasResult is True when the inserted row could be read back under
            ' @pKodePerintahKerja.
            R.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            ' Unlike the read methods, a completed insert is SUCCESS even if the read-back found
            ' no row. Check IsHasResult or Rows to confirm the row is there.
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            ' A server error, such as a constraint violation or a value that cannot convert to its
            ' column type, ends here. Only the message is kept, and the result is FAILED.
            If SqlDr IsNot Nothing Then SqlDr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = R
        Return R
    End Function

    ''' <summary>
    ''' The SELECT runs before the DELETE in the same batch, so Rows receives the rows as they were
    ''' just before removal. Closing the reader lets the rest of the batch complete.
    ''' </summary>
    Private FProcess_WorkOrderD As String = "SELECT [KodePerintahKerja], [TanggalJam], [KodeBus], [Kilometer], [KodeMekanik], [JenisPekerjaan], [PemberiOrder], [PenerimaOrder], [TanggalJamTunda1], [TanggalJamTunda2], [CatatanTunda], [TanggalJamSelesai], [CatatanSelesai], [Status], [CB], [CO], [MB], [MO], [KodeLaporan] FROM [Process_WorkOrder] WHERE [KodePerintahKerja] = @pKodePerintahKerja; DELETE FROM [Process_WorkOrder] WHERE [KodePerintahKerja] = @pKodePerintahKerja;"
    ''' <summary>
    ''' Removes rows with the given key. The result is SUCCESS whether or not anything matched.
    ''' IsHasResult and Rows show what was deleted, and an unmatched key leaves Rows empty with
    ''' IsHasResult False.
    ''' </summary>
    Public Function DeleteByKey(ByVal pKodePerintahKerja As String) As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_WorkOrderD
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_WorkOrderD
        End If
        Try

            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pKodePerintahKerja", SqlDbType.VarChar)
                SqlCmd.Parameters(0).Value = pKodePerintahKerja
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerintahKerja", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodePerintahKerja
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            R.IsHasResult = AssignResult(SqlDr)
            ' Closing the reader processes the remaining DELETE. An error raised there is caught
            ' below and turns the result into FAILED.
            SqlDr.Close()
            SqlDr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = R
        Return R
    End Function

    ''' <summary>
    ''' Both {0} placeholders receive the same Filter. The rows returned are therefore those
    ''' matching the same condition the DELETE uses, captured just before they are removed.
    ''' </summary>
    Private FProcess_WorkOrderDF As String = "SELECT [KodePerintahKerja], [TanggalJam], [KodeBus], [Kilometer], [KodeMekanik], [JenisPekerjaan], [PemberiOrder], [PenerimaOrder], [TanggalJamTunda1], [TanggalJamTunda2], [CatatanTunda], [TanggalJamSelesai], [CatatanSelesai], [Status], [CB], [CO], [MB], [MO], [KodeLaporan] FROM [Process_WorkOrder] WHERE {0}; DELETE FROM [Process_WorkOrder] WHERE {0};"
    ''' <summary>
    ''' Deletes every row matching a caller-written condition and reports them through Rows. For
    ''' example, Filter "[Status] = 'X'" selects and then deletes all rows with that status.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FProcess_WorkOrderDF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_WorkOrderDF, Filter)
        End If
        Try

            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            R.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = R
        Return R
    End Function

    ''' <summary>
    ''' TRUNCATE removes every row in the table and produces no result set.
    ''' </summary>
    Private FProcess_WorkOrderT As String = "TRUNCATE TABLE [Process_WorkOrder];"
    ''' <summary>
    ''' Empties the table. AssignResult reads nothing, so Rows is cleared and IsHasResult is False
    ''' while the result is SUCCESS. Inside a SqlTrans the statement runs on the shared transaction
    ''' command like the others.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_WorkOrderT
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_WorkOrderT
        End If
        Try

            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            R.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = R
        Return R
    End Function

    Private FProcess_WorkOrderU As String = "UPDATE [Process_WorkOrder] SET [KodePerintahKerja] = @ppkKodePerintahKerja, [TanggalJam] = @pTanggalJam, [KodeBus] = @pKodeBus, [Kilometer] = @pKilometer, [KodeMekanik] = @pKodeMekanik, [JenisPekerjaan] = @pJenisPekerjaan, [PemberiOrder] = @pPemberiOrder, [PenerimaOrder] = @pPenerimaOrder, [TanggalJamTunda1] = @pTanggalJamTunda1, [TanggalJamTunda2] = @pTanggalJamTunda2, [CatatanTunda] = @pCatatanTunda, [TanggalJamSelesai] = @pTanggalJamSelesai, [CatatanSelesai] = @pCatatanSelesai, [Status] = @pStatus, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [KodeLaporan] = @pKodeLaporan WHERE [KodePerintahKerja] = @pkKodePerintahKerja; SELECT [KodePerintahKerja], [TanggalJam], [KodeBus], [Kilometer], [KodeMekanik], [JenisPekerjaan], [PemberiOrder], [PenerimaOrder], [TanggalJamTunda1], [TanggalJamTunda2], [CatatanTunda], [TanggalJamSelesai], [CatatanSelesai], [Status], [CB], [CO], [MB], [MO], [KodeLaporan] FROM [Process_WorkOrder] WHERE [KodePerintahKerja] = @ppkKodePerintahKerja;"
    ''' <summary>
    ''' First step of an edit. It remembers the key, runs the key lookup, and copies the matching
    ''' row into a fresh UpdateRow rather than into Rows. The key is stored before the read, so it
    ''' stays set even when the result is EMPTY or FAILED.
    ''' </summary>
    Public Function BeginUpdate(ByVal pKodePerintahKerja As String) As ExecutionResult
        pkKodePerintahKerja = pKodePerintahKerja
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_WorkOrderSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_WorkOrderSK
        End If
        Try

            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pKodePerintahKerja", SqlDbType.VarChar)
                SqlCmd.Parameters(0).Value = pKodePerintahKerja
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerintahKerja", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodePerintahKerja
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' Rows is emptied and UpdateRow replaced by a new instance, so no field from an
            ' earlier edit carries over. With no match, UpdateRow stays a blank row.
            Rows.Clear()
            UpdateRow = New Process_WorkOrderRow
            ' Starts as EMPTY and turns into SUCCESS only inside the loop, so the result reports
            ' whether any row was read.
            R.Result = RESULTTYPE.EMPTY
            ' Each matching row overwrites the same UpdateRow. If several rows shared the key, the
            ' last one read is the one kept.
            Do While SqlDr.Read()
                ' The key column is assigned without a NULL check. A NULL there fails the
                ' conversion and the call returns FAILED.
                UpdateRow.KodePerintahKerja = SqlDr(0)
                ' IIf evaluates SqlDr(1) even when the column is NULL. The indexer then returns
                ' DBNull.Value, and the IsDBNull test selects Nothing instead.
                UpdateRow.TanggalJam = IIf(SqlDr.IsDBNull(1), Nothing, SqlDr(1))
                UpdateRow.KodeBus = IIf(SqlDr.IsDBNull(2), Nothing, SqlDr(2))
                ' The typed If operator yields a Decimal?, so a NULL column becomes a null
                ' Kilometer. A stored value passes through Double before becoming Decimal, for
                ' example 12345.6 becomes 12345.6.
                UpdateRow.Kilometer = If(SqlDr.IsDBNull(3), Nothing, CType(CDbl(SqlDr(3)), Decimal?))
                UpdateRow.KodeMekanik = IIf(SqlDr.IsDBNull(4), Nothing, SqlDr(4))
                UpdateRow.JenisPekerjaan = IIf(SqlDr.IsDBNull(5), Nothing, SqlDr(5))
                UpdateRow.PemberiOrder = IIf(SqlDr.IsDBNull(6), Nothing, SqlDr(6))
                UpdateRow.PenerimaOrder = IIf(SqlDr.IsDBNull(7), Nothing, SqlDr(7))
                UpdateRow.TanggalJamTunda1 = IIf(SqlDr.IsDBNull(8), Nothing, SqlDr(8))
                UpdateRow.TanggalJamTunda2 = IIf(SqlDr.IsDBNull(9), Nothing, SqlDr(9))
                UpdateRow.CatatanTunda = IIf(SqlDr.IsDBNull(10), Nothing, SqlDr(10))
                UpdateRow.TanggalJamSelesai = IIf(SqlDr.IsDBNull(11), Nothing, SqlDr(11))
                UpdateRow.CatatanSelesai = IIf(SqlDr.IsDBNull(12), Nothing, SqlDr(12))
                UpdateRow.Status = IIf(SqlDr.IsDBNull(13), Nothing, SqlDr(13))
                UpdateRow.CB = IIf(SqlDr.IsDBNull(14), Nothing, SqlDr(14))
                UpdateRow.CO = IIf(SqlDr.IsDBNull(15), Nothing, SqlDr(15))
                UpdateRow.MB = IIf(SqlDr.IsDBNull(16), Nothing, SqlDr(16))
                UpdateRow.MO = IIf(SqlDr.IsDBNull(17), Nothing, SqlDr(17))
                UpdateRow.KodeLaporan = IIf(SqlDr.IsDBNull(18), Nothing, SqlDr(18))
                R.Result = RESULTTYPE.SUCCESS
            Loop
            SqlDr.Close()
            SqlDr = Nothing
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = R
        Return R
    End Function

    ''' <summary>
    ''' Second step of an edit. It writes every field of UpdateRow to the row identified by the key
    ''' that BeginUpdate stored, then reads the row back into Rows under its current key.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' Without a stored key there is nothing to target. A new, default ExecutionResult is
        ' returned and LastExecutionResult is left as it was.
        If pkKodePerintahKerja = Nothing Then Return New ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_WorkOrderU
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_WorkOrderU
        End If
        Try

            If SqlTransObj Is Nothing Then
                GetDataByKey(pkKodePerintahKerja)
                ' Index 0 carries the old key for the WHERE clause and index 1 the possibly
                ' changed key from UpdateRow. The remaining indexes 2 to 19 follow the column
                ' order.
                SqlCmd.Parameters.Add("@pkKodePerintahKerja", SqlDbType.VarChar)
                SqlCmd.Parameters(0).Value = pkKodePerintahKerja
                SqlCmd.Parameters.Add("@ppkKodePerintahKerja", SqlDbType.VarChar)
                SqlCmd.Parameters(1).Value = UpdateRow.KodePerintahKerja
                SqlCmd.Parameters.Add("@pTanggalJam", SqlDbType.DateTime)
                ' Every column is rewritten, not just edited ones. A field left as Nothing on
                ' UpdateRow, including one BeginUpdate found NULL, is written back as NULL.
                SqlCmd.Parameters(2).Value = IIf(UpdateRow.TanggalJam Is Nothing, DBNull.Value, UpdateRow.TanggalJam)
                SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                SqlCmd.Parameters(3).Value = IIf(UpdateRow.KodeBus Is Nothing, DBNull.Value, UpdateRow.KodeBus)
                SqlCmd.Parameters.Add("@pKilometer", SqlDbType.Decimal)
                SqlCmd.Parameters(4).Value = IIf(UpdateRow.Kilometer Is Nothing, DBNull.Value, UpdateRow.Kilometer)
                SqlCmd.Parameters.Add("@pKodeMekanik", SqlDbType.VarChar)
                SqlCmd.Parameters(5).Value = IIf(UpdateRow.KodeMekanik Is Nothing, DBNull.Value, UpdateRow.KodeMekanik)
                SqlCmd.Parameters.Add("@pJenisPekerjaan", SqlDbType.VarChar)
                SqlCmd.Parameters(6).Value = IIf(UpdateRow.JenisPekerjaan Is Nothing, DBNull.Value, UpdateRow.JenisPekerjaan)
                SqlCmd.Parameters.Add("@pPemberiOrder", SqlDbType.VarChar)
                SqlCmd.Parameters(7).Value = IIf(UpdateRow.PemberiOrder Is Nothing, DBNull.Value, UpdateRow.PemberiOrder)
                SqlCmd.Parameters.Add("@pPenerimaOrder", SqlDbType.VarChar)
                SqlCmd.Parameters(8).Value = IIf(UpdateRow.PenerimaOrder Is Nothing, DBNull.Value, UpdateRow.PenerimaOrder)
                SqlCmd.Parameters.Add("@pTanggalJamTunda1", SqlDbType.DateTime)
                SqlCmd.Parameters(9).Value = IIf(UpdateRow.TanggalJamTunda1 Is Nothing, DBNull.Value, UpdateRow.TanggalJamTunda1)
                SqlCmd.Parameters.Add("@pTanggalJamTunda2", SqlDbType.DateTime)
                SqlCmd.Parameters(10).Value = IIf(UpdateRow.TanggalJamTunda2 Is Nothing, DBNull.Value, UpdateRow.TanggalJamTunda2)
                SqlCmd.Parameters.Add("@pCatatanTunda", SqlDbType.VarChar)
                SqlCmd.Parameters(11).Value = IIf(UpdateRow.CatatanTunda Is Nothing, DBNull.Value, UpdateRow.CatatanTunda)
                SqlCmd.Parameters.Add("@pTanggalJamSelesai", SqlDbType.DateTime)
                SqlCmd.Parameters(12).Value = IIf(UpdateRow.TanggalJamSelesai Is Nothing, DBNull.Value, UpdateRow.TanggalJamSelesai)
                SqlCmd.Parameters.Add("@pCatatanSelesai", SqlDbType.VarChar)
                SqlCmd.Parameters(13).Value = IIf(UpdateRow.CatatanSelesai Is Nothing, DBNull.Value, UpdateRow.CatatanSelesai)
                SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlCmd.Parameters(14).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
                SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlCmd.Parameters(15).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlCmd.Parameters(16).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlCmd.Parameters(17).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlCmd.Parameters(18).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlCmd.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                SqlCmd.Parameters(19).Value = IIf(UpdateRow.KodeLaporan Is Nothing, DBNull.Value, UpdateRow.KodeLaporan)
                ' The reader skips the UPDATE's row count and returns the trailing SELECT, so
                ' AssignResult sees the row as it now stands.
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Same parameter list as the branch above, rebuilt on the shared command after
                ' clearing its previous parameters.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodePerintahKerja", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodePerintahKerja
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodePerintahKerja", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodePerintahKerja
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJam", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.TanggalJam Is Nothing, DBNull.Value, UpdateRow.TanggalJam)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.KodeBus Is Nothing, DBNull.Value, UpdateRow.KodeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pKilometer", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.Kilometer Is Nothing, DBNull.Value, UpdateRow.Kilometer)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeMekanik", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.KodeMekanik Is Nothing, DBNull.Value, UpdateRow.KodeMekanik)
                SqlTransObj.SqlCmd.Parameters.Add("@pJenisPekerjaan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.JenisPekerjaan Is Nothing, DBNull.Value, UpdateRow.JenisPekerjaan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPemberiOrder", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.PemberiOrder Is Nothing, DBNull.Value, UpdateRow.PemberiOrder)
                SqlTransObj.SqlCmd.Parameters.Add("@pPenerimaOrder", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.PenerimaOrder Is Nothing, DBNull.Value, UpdateRow.PenerimaOrder)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamTunda1", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.TanggalJamTunda1 Is Nothing, DBNull.Value, UpdateRow.TanggalJamTunda1)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamTunda2", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.TanggalJamTunda2 Is Nothing, DBNull.Value, UpdateRow.TanggalJamTunda2)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatanTunda", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.CatatanTunda Is Nothing, DBNull.Value, UpdateRow.CatatanTunda)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamSelesai", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.TanggalJamSelesai Is Nothing, DBNull.Value, UpdateRow.TanggalJamSelesai)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatanSelesai", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.CatatanSelesai Is Nothing, DBNull.Value, UpdateRow.CatatanSelesai)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(UpdateRow.KodeLaporan Is Nothing, DBNull.Value, UpdateRow.KodeLaporan)
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' IsHasResult is True when a row exists under the new key after the update.
            R.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            ' Reached only after the batch succeeded. The remembered key moves to the new value so
            ' a follow-up Update finds the renamed row. On failure it keeps the old key.
            pkKodePerintahKerja = UpdateRow.KodePerintahKerja
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = R
        Return R
    End Function

    ''' <summary>
    ''' The SELECT runs before the UPDATE, so Rows holds values from before the change. {1} is a raw
    ''' SET list; for example, Filter "[KodeBus] = 'B1'" with SetValues "[Status] = 'X'" gives "...
    ''' WHERE [KodeBus] = 'B1'; UPDATE [Process_WorkOrder] SET [Status] = 'X' WHERE [KodeBus] =
    ''' 'B1';".
    ''' </summary>
    Private FProcess_WorkOrderUF As String = "SELECT [KodePerintahKerja], [TanggalJam], [KodeBus], [Kilometer], [KodeMekanik], [JenisPekerjaan], [PemberiOrder], [PenerimaOrder], [TanggalJamTunda1], [TanggalJamTunda2], [CatatanTunda], [TanggalJamSelesai], [CatatanSelesai], [Status], [CB], [CO], [MB], [MO], [KodeLaporan] FROM [Process_WorkOrder] WHERE {0}; UPDATE [Process_WorkOrder] SET {1} WHERE {0};"
    ''' <summary>
    ''' Applies a caller-written SET list to all rows matching a caller-written condition. The
    ''' result is SUCCESS whether or not any row matched.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FProcess_WorkOrderUF, Filter, SetValues)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_WorkOrderUF, Filter, SetValues)
        End If
        Try

            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            R.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = R
        Return R
    End Function

    ''' <summary>
    ''' Sends every queued InsertRow entry to the table in one SqlBulkCopy operation. An empty queue
    ''' writes nothing and still reports SUCCESS.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim R As New ExecutionResult
        Try
            ' Columns added by name only default to String. SqlBulkCopy without explicit mappings
            ' matches columns by position, so this order must match the destination table's column
            ' order.
            Dim Dt As New DataTable("Process_WorkOrder")
            With Dt
                .Columns.Add("KodePerintahKerja")
                .Columns.Add("TanggalJam")
                .Columns.Add("KodeBus")
                .Columns.Add("Kilometer")
                .Columns.Add("KodeMekanik")
                .Columns.Add("JenisPekerjaan")
                .Columns.Add("PemberiOrder")
                .Columns.Add("PenerimaOrder")
                .Columns.Add("TanggalJamTunda1")
                .Columns.Add("TanggalJamTunda2")
                .Columns.Add("CatatanTunda")
                .Columns.Add("TanggalJamSelesai")
                .Columns.Add("CatatanSelesai")
                .Columns.Add("Status")
                .Columns.Add("CB")
                .Columns.Add("CO")
                .Columns.Add("MB")
                .Columns.Add("MO")
                .Columns.Add("KodeLaporan")
            End With
            For Each d As Process_WorkOrderRow In InsertRow
                ' Each row contributes its RowArray, whose values must come in the same order as
                ' the columns added above.
                Dt.Rows.Add(d.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                ' The private connection is opened and closed inside Using, so it is released even
                ' if WriteToServer throws.
                Using SqlCon As New SqlConnection(ConnectionString)
                    SqlCon.Open()
                    Using sqlBulk As New SqlBulkCopy(SqlCon)
                        sqlBulk.DestinationTableName = "Process_WorkOrder"
                        sqlBulk.WriteToServer(Dt)
                    End Using
                    Dt.Dispose()
                    R.Result = RESULTTYPE.SUCCESS
                    InsertRow.Clear()
                    ' Leaves the Try after both Using blocks dispose their objects, skipping the
                    ' transaction copy below.
                    Exit Try
                End Using
            End If
            ' Passing SqlTransObj's connection and transaction makes the copy part of that
            ' transaction. Its outcome then depends on how the owner finishes the transaction.
            Using sqlBulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                sqlBulk.DestinationTableName = "Process_WorkOrder"
                sqlBulk.WriteToServer(Dt)
            End Using
            Dt.Dispose()
            R.Result = RESULTTYPE.SUCCESS
            ' The queue is cleared only after a successful write. When WriteToServer throws, the
            ' Catch runs first, and the rows stay queued for another attempt.
            InsertRow.Clear()
        Catch ex As Exception
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = R
        Return R
    End Function

    ''' <summary>
    ''' Returns True when a row with this key exists, that is when the lookup read at least one row.
    ''' As a side effect it replaces Rows and LastExecutionResult through GetDataByKey.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pKodePerintahKerja As String) As Boolean
        Try
            If GetDataByKey(pKodePerintahKerja).IsHasResult = True Then
                Return True
            End If
            Return False
        Catch ex As Exception
            ' Any exception GetDataByKey lets out, such as a failed Connection.Open, is rethrown
            ' unchanged to the caller.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Assign and get data from SQL to Rows.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlClient.SqlDataReader) As Boolean
        ' Clearing first means every command's result replaces Rows rather than adding to it. A
        ' reader with no result set, as after TRUNCATE, leaves Rows empty.
        Rows.Clear()

        ' Only the first result set is read. Batches that also delete or update rely on their
        ' SELECT coming first, or on statements that produce no result set.
        Do While Dr.Read()
            Dim r As New Process_WorkOrderRow
            ' Columns are read by ordinal 0 to 18, matching the SELECT lists above. The key is not
            ' checked for NULL, while every other column maps NULL to Nothing.
            r.KodePerintahKerja = Dr(0)
            r.TanggalJam = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            r.KodeBus = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
            ' Same conversion as in BeginUpdate: a NULL Kilometer stays null, and other values go
            ' through Double into a Decimal?.
            r.Kilometer = If(Dr.IsDBNull(3), Nothing, CType(CDbl(Dr(3)), Decimal?))
            r.KodeMekanik = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            r.JenisPekerjaan = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
            r.PemberiOrder = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
            r.PenerimaOrder = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            r.TanggalJamTunda1 = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            r.TanggalJamTunda2 = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            r.CatatanTunda = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
            r.TanggalJamSelesai = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
            r.CatatanSelesai = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
            r.Status = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
            r.CB = IIf(Dr.IsDBNull(14), Nothing, Dr(14))
            r.CO = IIf(Dr.IsDBNull(15), Nothing, Dr(15))
            r.MB = IIf(Dr.IsDBNull(16), Nothing, Dr(16))
            r.MO = IIf(Dr.IsDBNull(17), Nothing, Dr(17))
            r.KodeLaporan = IIf(Dr.IsDBNull(18), Nothing, Dr(18))
            ' A new row object is created for each record read, so rows already in the list are
            ' never changed by later reads.
            Rows.Add(r)
        Loop
        ' True for one or more rows and False for none. Callers store this as IsHasResult.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
