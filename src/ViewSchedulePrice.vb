Imports System.Data.SqlClient

''' <summary>
''' Price of one seat class (TipeBangku) on a trip for a pickup/destination pair. Read only.
''' </summary>
Public Class ViewSchedulePrice

    ''' <summary>
    ''' Used only when the instance is built from a connection string. With a SqlTrans, the command
    ''' and connection of that object are used instead.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the path that opens its own connection. CloseConnection
    ''' closes that connection when the reader is closed.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    ''' <summary>
    ''' Cleared and refilled by AssignResult. If ExecuteReader throws, AssignResult never runs, so
    ''' the list keeps the rows of the last successful call.
    ''' </summary>
    Public Rows As List(Of ViewSchedulePriceRow) = New List(Of ViewSchedulePriceRow)
    Public UpdateRow As ViewSchedulePriceRow = New ViewSchedulePriceRow
    Public InsertRow As List(Of ViewSchedulePriceRow) = New List(Of ViewSchedulePriceRow)
    ''' <summary>
    ''' When set, GetDataFilter uses this object's command and already-open connection and never
    ''' closes them, so the caller owns their lifetime.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' String.Format pastes the filter in as the whole WHERE condition, so the caller must pass a
    ''' complete SQL condition, e.g. [KodeRute] = 'R1'.
    ''' </summary>
    Private FViewSchedulePriceSAF As String = "SELECT [KodePerjalanan], [TipeBangku], [KodeRute], [KodePickup], [KodeDestinasi], [Harga] FROM [ViewSchedulePrice] WHERE {0};"

    ReadOnly Property Row() As ViewSchedulePriceRow
        Get
            ' Needs RowCount > 0. On an empty list, Rows(0) throws ArgumentOutOfRangeException.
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

    Public Function GetDataFilter(Filter As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FViewSchedulePriceSAF, Filter)
            ' The connection is opened outside the Try, so a failure to connect reaches the caller
            ' as an exception, not as a FAILED result.
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewSchedulePriceSAF, Filter)

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' The shared command may still carry parameters from an earlier call on the same
                ' transaction. This text takes none, so they are cleared.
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
            ' Reader is still Nothing when ExecuteReader itself threw, hence the check.
            If Reader IsNot Nothing Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        ' Closes only the connection this method created. A shared transaction connection stays
        ' open for the caller's next call.
        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    Public Function AssignResult(Dr As SqlClient.SqlDataReader) As Boolean

        Rows.Clear()

        While Dr.Read

            Dim R As ViewSchedulePriceRow = New ViewSchedulePriceRow
            ' Columns are read by position, so they must follow the SELECT list order. Columns 0,
            ' 2, 3 and 4 are not tested for DBNull; a null there fails the assignment, which the
            ' Catch reports as FAILED.
            R.KodePerjalanan = Dr(0)
            R.TipeBangku = If((Dr.IsDBNull(1)), Nothing, Dr(1))
            R.KodeRute = Dr(2)
            R.KodePickup = Dr(3)
            R.KodeDestinasi = Dr(4)
            ' The typed Nothing gives an empty Decimal? for a null price. For example, DBNull
            ' gives Harga Is Nothing, and 12500 gives 12500D.
            R.Harga = If((Dr.IsDBNull(5)), Nothing, New Decimal?(CDec(Dr(5))))
            Rows.Add(R)

        End While

        If (Rows.Count > 0) Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
