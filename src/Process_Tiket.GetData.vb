Partial Public Class Process_Tiket

    ''' <summary>
    ''' The SqlTrans reference is copied into SqlTransObj. After that, every query method runs
    ''' through SqlTransObj.SqlCmd instead of opening its own connection. Passing Nothing selects
    ''' standalone mode. Reassigning the caller's variable later does not affect this object.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Runs FProcess_TiketSA with no parameters and loads every returned row into Rows through
    ''' AssignResult.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult()
        Dim sqlcmd As SqlClient.SqlCommand = Nothing
        Dim sqldatareader As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            sqlcmd = New SqlClient.SqlCommand()
            sqlcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlcmd.CommandType = Data.CommandType.Text
            sqlcmd.CommandTimeout = Common.CommandTimeout
            sqlcmd.CommandText = FProcess_TiketSA
            ' The connection is opened outside the Try, so a failure here is thrown to the caller
            ' and leaves LastExecutionResult unchanged.
            sqlcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TiketSA
        End If

        Try
            If SqlTransObj Is Nothing Then
                sqldatareader = sqlcmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' Leftover parameters on the shared command are removed, because this statement
                ' binds none.
                SqlTransObj.SqlCmd.Parameters.Clear()
                sqldatareader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' IsHasResult comes from AssignResult, which returns True only when Rows.Count > 0. It
            ' therefore always agrees with the EMPTY or SUCCESS choice below.
            ExecResult.IsHasResult = AssignResult(sqldatareader)

            sqldatareader.Close()
            sqldatareader = Nothing

            ' For example, a query that returns no rows gives EMPTY with IsHasResult False, and
            ' one that returns 3 rows gives SUCCESS with 3 entries in Rows.
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' Closing the reader on failure releases the connection. On the transaction path this
            ' lets the next command on the shared connection run.
            If sqldatareader IsNot Nothing Then sqldatareader.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        ' The transaction's command is left open and undisposed because SqlTransObj owns it and
        ' later calls reuse it.
        If SqlTransObj Is Nothing Then
            sqlcmd.Connection.Close()
            sqlcmd.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function

    ''' <summary>
    ''' Runs Query exactly as given. The query must return the thirty columns in the order
    ''' AssignResult reads them, 0 = KodeTiket through 29 = PaymentDate. Values are bound from
    ''' SqlCmdParamList, not written into the text.
    ''' </summary>
    Public Function GetDataByQuery(Query As String) As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult()
        Dim sqlcmd As SqlClient.SqlCommand = Nothing
        Dim sqldatareader As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            sqlcmd = New SqlClient.SqlCommand()
            sqlcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlcmd.CommandType = Data.CommandType.Text
            sqlcmd.CommandTimeout = Common.CommandTimeout
            sqlcmd.CommandText = Query
            sqlcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = Query
        End If

        Try
            ' ParCmd points at whichever command will actually run, so one loop binds parameters
            ' in both modes.
            Dim ParCmd As SqlClient.SqlCommand = If(SqlTransObj Is Nothing, sqlcmd, SqlTransObj.SqlCmd)
            ' The clear is a no-op on a new command. On the shared command it removes the previous
            ' statement's parameters before the list is added.
            ParCmd.Parameters.Clear()
            For Each ItemSqlCmdParam As SqlCmdParam In SqlCmdParamList
                ParCmd.Parameters.Add(ItemSqlCmdParam.Name, ItemSqlCmdParam.DbType)
                ' Count - 1 is always the parameter just added. For example, the third item in
                ' SqlCmdParamList lands at index 2.
                ParCmd.Parameters(ParCmd.Parameters.Count - 1).Value = ItemSqlCmdParam.Value
            Next

            If SqlTransObj Is Nothing Then
                sqldatareader = sqlcmd.ExecuteReader(Me.CommandBehaviour)
            Else
                sqldatareader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(sqldatareader)

            sqldatareader.Close()
            sqldatareader = Nothing

            ' The list is replaced only after a successful read. If execution or reading fails,
            ' the same parameters stay queued and are sent again with the next GetDataByQuery or
            ' GetDataByParam call.
            SqlCmdParamList = New List(Of SqlCmdParam)()

            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If sqldatareader IsNot Nothing Then sqldatareader.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            sqlcmd.Connection.Close()
            sqlcmd.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function

    ''' <summary>
    ''' Uses the same statement and key parameters as BeginUpdate, but fills Rows and leaves
    ''' UpdateRow and the pk fields alone. IsKeyAvailable reads this call's IsHasResult.
    ''' </summary>
    Public Function GetDataByKey(pKodePerjalanan As String, pNomorBangku As String) As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult()
        Dim sqlcmd As SqlClient.SqlCommand = Nothing
        Dim sqldatareader As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            sqlcmd = New SqlClient.SqlCommand()
            sqlcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlcmd.CommandType = Data.CommandType.Text
            sqlcmd.CommandTimeout = Common.CommandTimeout
            sqlcmd.CommandText = FProcess_TiketSK
            sqlcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TiketSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' A newly created command has no parameters, so indexes 0 and 1 are the two just
                ' added.
                sqlcmd.Parameters.Add("@pKodePerjalanan", Data.SqlDbType.VarChar)
                sqlcmd.Parameters(0).Value = pKodePerjalanan
                sqlcmd.Parameters.Add("@pNomorBangku", Data.SqlDbType.VarChar)
                sqlcmd.Parameters(1).Value = pNomorBangku
                sqldatareader = sqlcmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' Clearing first keeps indexes 0 and 1 pointing at this call's parameters on the
                ' reused command.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", Data.SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodePerjalanan
                SqlTransObj.SqlCmd.Parameters.Add("@pNomorBangku", Data.SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = pNomorBangku
                sqldatareader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(sqldatareader)

            sqldatareader.Close()
            sqldatareader = Nothing

            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If sqldatareader IsNot Nothing Then sqldatareader.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            sqlcmd.Connection.Close()
            sqlcmd.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function

    Public Function GetDataByParam(Filter As String) As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult()
        Dim sqlcmd As SqlClient.SqlCommand = Nothing
        Dim sqldatareader As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            sqlcmd = New SqlClient.SqlCommand()
            sqlcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlcmd.CommandType = Data.CommandType.Text
            sqlcmd.CommandTimeout = Common.CommandTimeout
            ' Filter is placed at {0} as raw SQL text.
            sqlcmd.CommandText = String.Format(FProcess_TiketSAF, Filter)
            sqlcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_TiketSAF, Filter)
        End If

        Try
            Dim ParCmd As SqlClient.SqlCommand = If(SqlTransObj Is Nothing, sqlcmd, SqlTransObj.SqlCmd)
            ParCmd.Parameters.Clear()
            For Each ItemSqlCmdParam As SqlCmdParam In SqlCmdParamList
                ParCmd.Parameters.Add(ItemSqlCmdParam.Name, ItemSqlCmdParam.DbType)
                ParCmd.Parameters(ParCmd.Parameters.Count - 1).Value = ItemSqlCmdParam.Value
            Next

            If SqlTransObj Is Nothing Then
                sqldatareader = sqlcmd.ExecuteReader(Me.CommandBehaviour)
            Else
                sqldatareader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(sqldatareader)

            sqldatareader.Close()
            sqldatareader = Nothing

            ' As in GetDataByQuery, the list is reset only when the read succeeds.
            SqlCmdParamList = New List(Of SqlCmdParam)()

            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If sqldatareader IsNot Nothing Then sqldatareader.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            sqlcmd.Connection.Close()
            sqlcmd.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function

    ''' <summary>
    ''' Binds no parameters, so Filter must be complete SQL text. SqlCmdParamList is not read or
    ''' reset here and stays queued for a later GetDataByQuery or GetDataByParam call.
    ''' </summary>
    Public Function GetDataFilter(Filter As String) As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult()
        Dim sqlcmd As SqlClient.SqlCommand = Nothing
        Dim sqldatareader As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            sqlcmd = New SqlClient.SqlCommand()
            sqlcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlcmd.CommandType = Data.CommandType.Text
            sqlcmd.CommandTimeout = Common.CommandTimeout
            sqlcmd.CommandText = String.Format(FProcess_TiketSAF, Filter)
            sqlcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_TiketSAF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
                sqldatareader = sqlcmd.ExecuteReader(Me.CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                sqldatareader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(sqldatareader)

            sqldatareader.Close()
            sqldatareader = Nothing

            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If sqldatareader IsNot Nothing Then sqldatareader.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            sqlcmd.Connection.Close()
            sqlcmd.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function

    ''' <summary>
    ''' Same as GetDataFilter, except that FProcess_TiketSAFTOPN also takes the row count.
    ''' </summary>
    Public Function GetDataFilterTopN(Filter As String, NumberOfRows As Integer) As ExecutionResult
        Dim ExecResult As ExecutionResult = New ExecutionResult()
        Dim sqlcmd As SqlClient.SqlCommand = Nothing
        Dim sqldatareader As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            sqlcmd = New SqlClient.SqlCommand()
            sqlcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlcmd.CommandType = Data.CommandType.Text
            sqlcmd.CommandTimeout = Common.CommandTimeout
            ' String.Format puts Filter at {0} and NumberOfRows at {1}. For example, NumberOfRows
            ' = 25 is inserted as the text 25.
            sqlcmd.CommandText = String.Format(FProcess_TiketSAFTOPN, Filter, NumberOfRows)
            sqlcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_TiketSAFTOPN, Filter, NumberOfRows)
        End If

        Try
            If SqlTransObj Is Nothing Then
                sqldatareader = sqlcmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' This statement binds no parameters, so the shared command is cleared of earlier
                ' ones.
                SqlTransObj.SqlCmd.Parameters.Clear()
                sqldatareader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(sqldatareader)

            sqldatareader.Close()
            sqldatareader = Nothing

            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If sqldatareader IsNot Nothing Then sqldatareader.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            sqlcmd.Connection.Close()
            sqlcmd.Dispose()
        End If

        ' As in every query method, this is set on both EMPTY or SUCCESS and FAILED. It is not set
        ' when opening the connection throws.
        LastExecutionResult = ExecResult

        Return ExecResult
    End Function

End Class
