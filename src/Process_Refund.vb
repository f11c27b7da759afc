Imports System.Data.SqlClient

''' <summary>
''' Refunds prepared by the back office for a sold seat. RefundTiket finds the row by trip, seat, passenger and agent,
''' then marks it Confirmed.
''' </summary>
Public Class Process_Refund

    Public ConnectionString As String = ""
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    Public Rows As List(Of Process_RefundRow) = New List(Of Process_RefundRow)
    Public UpdateRow As Process_RefundRow = New Process_RefundRow
    Public InsertRow As List(Of Process_RefundRow) = New List(Of Process_RefundRow)
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' {0} is the Filter and {1} the row limit. For example, "KodePerjalanan = 'T1' AND NomorBangku
    ''' = '4'" with 1 gives "SELECT TOP 1 ... WHERE KodePerjalanan = 'T1' AND NomorBangku = '4';".
    ''' </summary>
    Private FProcess_RefundSAFTOPN As String = "SELECT TOP {1} [KodeRefund], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [KodeAgen], [RefundValue], [Confirmed], [ConfirmedBy], [ConfirmedOn], [CB], [CO], [MB], [MO] FROM [Process_Refund] WHERE {0};"
    ''' <summary>
    ''' A two-statement batch that uses {0} twice: the SELECT returns the matching rows before the
    ''' change, then the UPDATE applies {1}. For example, "KodeRefund = 'R1'" and "Confirmed = 1"
    ''' give "... WHERE KodeRefund = 'R1'; UPDATE [Process_Refund] SET Confirmed = 1 WHERE
    ''' KodeRefund = 'R1';".
    ''' </summary>
    Private FProcess_RefundUF As String = "SELECT [KodeRefund], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [KodeAgen], [RefundValue], [Confirmed], [ConfirmedBy], [ConfirmedOn], [CB], [CO], [MB], [MO] FROM [Process_Refund] WHERE {0}; UPDATE [Process_Refund] SET {1} WHERE {0};"

    ''' <summary>
    ''' Throws when Rows is empty, so read it only after SUCCESS from GetDataFilterTopN or when
    ''' IsHasResult is True.
    ''' </summary>
    ReadOnly Property Row() As Process_RefundRow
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
    ''' With this constructor every method runs on the caller's SqlCmd and never opens or closes a
    ''' connection.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    Public Function GetDataFilterTopN(Filter As String, NumberOfRows As Integer) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FProcess_RefundSAFTOPN, Filter, NumberOfRows)
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_RefundSAFTOPN, Filter, NumberOfRows)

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

            ' EMPTY when nothing matched, so a TOP 1 lookup can branch on it before touching Row.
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
    ''' SetValues goes verbatim after SET, for example "Confirmed = 1, ConfirmedBy = 'U1'". The same
    ''' Filter both selects and updates, so Rows shows the matched rows with their values from
    ''' before the update.
    ''' </summary>
    Public Function UpdateFilter(Filter As String, SetValues As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FProcess_RefundUF, Filter, SetValues)
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_RefundUF, Filter, SetValues)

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

            ' Closing the reader reads through the rest of the batch, so the UPDATE has run by the
            ' time Close returns.
            Reader.Close()
            Reader = Nothing

            ' SUCCESS is set even when no row matched. IsHasResult False then shows the filter
            ' found nothing, so the UPDATE changed nothing.
            Result.Result = RESULTTYPE.SUCCESS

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
    ''' Reads only the first result set, so in UpdateFilter it sees the SELECT and never the UPDATE.
    ''' </summary>
    Public Function AssignResult(Dr As SqlClient.SqlDataReader) As Boolean

        Rows.Clear()

        While Dr.Read

            Dim R As Process_RefundRow = New Process_RefundRow
            ' KodeRefund is the only column read without a DBNull check.
            R.KodeRefund = Dr(0)
            R.KodePerjalanan = If((Dr.IsDBNull(1)), Nothing, Dr(1))
            R.NomorBangku = If((Dr.IsDBNull(2)), Nothing, Dr(2))
            R.NamaPenumpang = If((Dr.IsDBNull(3)), Nothing, Dr(3))
            R.NoHP = If((Dr.IsDBNull(4)), Nothing, Dr(4))
            R.KodeAgen = If((Dr.IsDBNull(5)), Nothing, Dr(5))
            ' The Decimal? wrapper types both branches of If as Decimal?, so a NULL RefundValue
            ' stays without a value. If(..., Nothing, CDec(...)) would turn NULL into 0.
            R.RefundValue = If((Dr.IsDBNull(6)), Nothing, New Decimal?(CDec(Dr(6))))
            R.Confirmed = If((Dr.IsDBNull(7)), Nothing, Dr(7))
            R.ConfirmedBy = If((Dr.IsDBNull(8)), Nothing, Dr(8))
            R.ConfirmedOn = If((Dr.IsDBNull(9)), Nothing, Dr(9))
            R.CB = If((Dr.IsDBNull(10)), Nothing, Dr(10))
            R.CO = If((Dr.IsDBNull(11)), Nothing, Dr(11))
            R.MB = If((Dr.IsDBNull(12)), Nothing, Dr(12))
            R.MO = If((Dr.IsDBNull(13)), Nothing, Dr(13))
            Rows.Add(R)

        End While

        If (Rows.Count > 0) Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
