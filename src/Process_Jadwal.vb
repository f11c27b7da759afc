Imports System.Data.SqlClient

''' <summary>
''' Trip schedule, one row per trip (KodePerjalanan). View_Jadwal shows these columns with the prices added.
''' </summary>
Public Class Process_Jadwal

    ''' <summary>
    ''' This is used only when no SqlTrans is supplied; the SqlTrans constructor leaves it empty.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' With CloseConnection, closing the reader also closes the connection that GetDataFilter
    ''' opened. The SqlTrans path calls ExecuteReader without this behaviour.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Holds the same ExecutionResult that the most recent GetDataFilter call returned.
    ''' </summary>
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    ''' <summary>
    ''' AssignResult clears this list before refilling it, so it holds only the rows of the latest
    ''' query.
    ''' </summary>
    Public Rows As List(Of Process_JadwalRow) = New List(Of Process_JadwalRow)
    Public UpdateRow As Process_JadwalRow = New Process_JadwalRow
    Public InsertRow As List(Of Process_JadwalRow) = New List(Of Process_JadwalRow)
    ''' <summary>
    ''' When this is set, queries run on its SqlCmd instead of on a new connection, so they share
    ''' that command's connection and transaction.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' The caller's filter text fills the {0} slot exactly as given and becomes the WHERE
    ''' condition, so it must be a complete SQL predicate. The column order fixes the reader indexes
    ''' that AssignResult uses, so adding or moving a column needs the matching change there.
    ''' </summary>
    Private FProcess_JadwalSAF As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [KodeDriver2], [Status], [CB], [CO], [MB], [MO], [OpenAPI], [KodeJadwalRute], [Tripcode], [KodeRestoran], [WaktuTibaRestoran] FROM [Process_Jadwal] WHERE {0};"

    ReadOnly Property Row() As Process_JadwalRow
        Get
            ' This throws when Rows is empty, so check RowCount or a SUCCESS result before reading
            ' it.
            Return Rows(0)
        End Get
    End Property

    ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    Public Sub New(pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Runs the SELECT with the given filter and fills Rows. The result is EMPTY when no row
    ''' matched, SUCCESS when at least one did, and FAILED, with the exception message, when
    ''' execution or reading throws.
    ''' </summary>
    Public Function GetDataFilter(Filter As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FProcess_JadwalSAF, Filter)
            ' The connection opens before the Try block, so a failure here reaches the caller as
            ' an exception rather than as a FAILED result.
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_JadwalSAF, Filter)

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' The shared command may still carry parameters from an earlier use, so they are
                ' cleared before this plain-text query runs.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing

            ' EMPTY versus SUCCESS depends on Rows, which AssignResult has just rebuilt from this
            ' query.
            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            ' If AssignResult throws partway through, Rows keeps the rows read so far even though
            ' the result is FAILED.
            If Reader IsNot Nothing Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        ' Only the command that this method created is closed and disposed; a supplied SqlTrans
        ' keeps its command and connection for further use.
        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Reads every row from the reader into a new Process_JadwalRow by column position, replacing
    ''' the previous contents of Rows. It returns True when at least one row was read.
    ''' </summary>
    Public Function AssignResult(Dr As SqlClient.SqlDataReader) As Boolean

        Rows.Clear()

        While Dr.Read

            Dim R As Process_JadwalRow = New Process_JadwalRow
            ' Columns 0 and 1 are assigned without a DBNull check, while each later column becomes
            ' Nothing when it is DBNull.
            R.KodePerjalanan = Dr(0)
            R.KodeRute = Dr(1)
            R.KodeBus = If((Dr.IsDBNull(2)), Nothing, Dr(2))
            R.KodeDriver = If((Dr.IsDBNull(3)), Nothing, Dr(3))
            R.KodeKenek = If((Dr.IsDBNull(4)), Nothing, Dr(4))
            R.WaktuKeberangkatan = If((Dr.IsDBNull(5)), Nothing, Dr(5))
            R.WaktuSampai = If((Dr.IsDBNull(6)), Nothing, Dr(6))
            R.Catatan = If((Dr.IsDBNull(7)), Nothing, Dr(7))
            R.KodeDriver2 = If((Dr.IsDBNull(8)), Nothing, Dr(8))
            R.Status = If((Dr.IsDBNull(9)), Nothing, Dr(9))
            R.CB = If((Dr.IsDBNull(10)), Nothing, Dr(10))
            R.CO = If((Dr.IsDBNull(11)), Nothing, Dr(11))
            R.MB = If((Dr.IsDBNull(12)), Nothing, Dr(12))
            R.MO = If((Dr.IsDBNull(13)), Nothing, Dr(13))
            R.OpenAPI = If((Dr.IsDBNull(14)), Nothing, Dr(14))
            R.KodeJadwalRute = If((Dr.IsDBNull(15)), Nothing, Dr(15))
            R.Tripcode = If((Dr.IsDBNull(16)), Nothing, Dr(16))
            R.KodeRestoran = If((Dr.IsDBNull(17)), Nothing, Dr(17))
            R.WaktuTibaRestoran = If((Dr.IsDBNull(18)), Nothing, Dr(18))
            Rows.Add(R)

        End While

        If (Rows.Count > 0) Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
