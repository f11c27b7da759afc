Imports System.Data.SqlClient

''' <summary>
''' Seat plotting: seats of a trip (KodeJadwal = KodePerjalanan) reserved for one agent between TanggalMulai and
''' TanggalBerakhir. The seats themselves are in Process_PlottingSeat under the same KodePlotting.
''' </summary>
Public Class Process_Plotting

    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only when this class opened its own connection, so closing the
    ''' reader also closes that connection. The shared SqlTrans path ignores it and leaves its
    ''' connection open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    ''' <summary>
    ''' AssignResult empties and refills this list. A query that fails before reading leaves the
    ''' previous rows in place.
    ''' </summary>
    Public Rows As List(Of Process_PlottingRow) = New List(Of Process_PlottingRow)
    Public UpdateRow As Process_PlottingRow = New Process_PlottingRow
    Public InsertRow As List(Of Process_PlottingRow) = New List(Of Process_PlottingRow)
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' {0} receives the Filter text verbatim as the whole WHERE condition, so the caller must pass
    ''' valid T-SQL, for example "KodeAgen = 'A1'".
    ''' </summary>
    Private FProcess_PlottingSAF As String = "SELECT [KodePlotting], [KodeAgen], [KodeJadwal], [TanggalMulai], [TanggalBerakhir], [CB], [CO], [MB], [MO] FROM [Process_Plotting] WHERE {0};"
    ''' <summary>
    ''' {1} is NumberOfRows. For example, Filter "KodeJadwal = 'J7'" with 5 gives "SELECT TOP 5 ...
    ''' WHERE KodeJadwal = 'J7';". TOP 0 returns no row and ends as EMPTY.
    ''' </summary>
    Private FProcess_PlottingSAFTOPN As String = "SELECT TOP {1} [KodePlotting], [KodeAgen], [KodeJadwal], [TanggalMulai], [TanggalBerakhir], [CB], [CO], [MB], [MO] FROM [Process_Plotting] WHERE {0};"

    ''' <summary>
    ''' Throws ArgumentOutOfRangeException when Rows is empty, so read it only after a query
    ''' returned SUCCESS.
    ''' </summary>
    ReadOnly Property Row() As Process_PlottingRow
        Get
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

    ''' <summary>
    ''' In this mode the caller owns the shared SqlCmd. Each query only overwrites its CommandText
    ''' and never closes it.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    Public Function GetDataFilter(Filter As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        ' The connection is opened outside the Try, so a connection failure reaches the caller as
        ' an exception and LastExecutionResult keeps its old value.
        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FProcess_PlottingSAF, Filter)
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_PlottingSAF, Filter)

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' The shared command may still carry parameters from an earlier statement.
                ' Clearing them keeps them from being sent with this parameterless text.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing

            ' EMPTY or SUCCESS depends only on whether AssignResult stored any row, the same
            ' answer that IsHasResult holds as a Boolean.
            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            ' A failure while reading leaves Rows holding whatever AssignResult added before the
            ' exception.
            If Reader IsNot Nothing Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        ' Only the command created above is closed and disposed. Closing a connection that
        ' CommandBehaviour already closed has no effect.
        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Same flow as GetDataFilter, except the row limit is written into the SQL text.
    ''' </summary>
    Public Function GetDataFilterTopN(Filter As String, NumberOfRows As Integer) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FProcess_PlottingSAFTOPN, Filter, NumberOfRows)
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_PlottingSAFTOPN, Filter, NumberOfRows)

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing

            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If Reader IsNot Nothing Then Reader.Close()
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
    ''' Reads by column position, not by name, so any reader passed here must return the nine
    ''' columns in the SELECT order above.
    ''' </summary>
    Public Function AssignResult(Dr As SqlClient.SqlDataReader) As Boolean

        Rows.Clear()

        While Dr.Read

            Dim R As Process_PlottingRow = New Process_PlottingRow
            ' The key column is read without a DBNull check. The other columns map NULL to
            ' Nothing, which leaves the Date? fields without a value.
            R.KodePlotting = Dr(0)
            R.KodeAgen = If((Dr.IsDBNull(1)), Nothing, Dr(1))
            R.KodeJadwal = If((Dr.IsDBNull(2)), Nothing, Dr(2))
            R.TanggalMulai = If((Dr.IsDBNull(3)), Nothing, Dr(3))
            R.TanggalBerakhir = If((Dr.IsDBNull(4)), Nothing, Dr(4))
            R.CB = If((Dr.IsDBNull(5)), Nothing, Dr(5))
            R.CO = If((Dr.IsDBNull(6)), Nothing, Dr(6))
            R.MB = If((Dr.IsDBNull(7)), Nothing, Dr(7))
            R.MO = If((Dr.IsDBNull(8)), Nothing, Dr(8))
            Rows.Add(R)

        End While

        If (Rows.Count > 0) Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
