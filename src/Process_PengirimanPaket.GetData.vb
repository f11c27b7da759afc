Imports System.Data
Imports System.Data.SqlClient

Partial Public Class Process_PengirimanPaket

    '-- Constructor
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        ' Stores the transaction object supplied by the caller. When it is Nothing, each method
        ' shown here opens a connection of its own. Otherwise statements run on SqlTransObj.SqlCmd
        ' inside that transaction.
        SqlTransObj = pSqlTransaction
    End Sub

    '-- Query string for Process_PengirimanPaket table
#Region "Query String"
#End Region

    '-- Get and Read process 
    Public Function [GetData]() As ExecutionResult
        ' Reads with FProcess_PengirimanPaketSA, which takes no parameters, and hands the reader
        ' to AssignResult.
        Dim pExecResult As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim sqlReader As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_PengirimanPaketSA
            ' Open comes before the Try, so a failed open reaches the caller as an exception
            ' rather than as FAILED.
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_PengirimanPaketSA
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                sqlReader = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clear removes parameters left on the shared command by an earlier statement,
                ' which this query does not use.
                SqlTransObj.SqlCmd.Parameters.Clear()
                sqlReader = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult must be given the reader while it is open. It is closed only
            ' afterwards.
            pExecResult.IsHasResult = AssignResult(sqlReader)
            sqlReader.Close()
            sqlReader = Nothing

            ' Unlike the delete methods, the status depends on Rows as it stands after
            ' AssignResult: a count of 0 gives EMPTY, and anything more gives SUCCESS.
            If Rows.Count() = 0 Then pExecResult.Result = RESULTTYPE.EMPTY Else pExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If sqlReader IsNot Nothing Then sqlReader.Close()
            pExecResult.MessageException = ex.Message
            pExecResult.Result = RESULTTYPE.FAILED
        End Try

        ' In a single-line If, the statements after the colon are also conditional, so Close and
        ' Dispose both run only on the standalone path, where SqlCmd was created.
        If (SqlTransObj Is Nothing) Then SqlCmd.Connection.Close() : SqlCmd.Dispose()

        LastExecutionResult = pExecResult
        Return pExecResult
    End Function

    ''' <summary>
    ''' Uses the same FProcess_PengirimanPaketSK query as BeginUpdate, but the rows go through
    ''' AssignResult, and pkNoPengiriman and UpdateRow are left unchanged.
    ''' </summary>
    Public Function [GetDataByKey](ByVal pNoPengiriman As String) As ExecutionResult
        Dim pExecResult As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim sqlReader As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_PengirimanPaketSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_PengirimanPaketSK
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
                SqlCmd.Parameters(0).Value = pNoPengiriman
                sqlReader = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clear comes first so that the single Add lands at index 0, which the next line
                ' writes to.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoPengiriman
                sqlReader = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            pExecResult.IsHasResult = AssignResult(sqlReader)
            sqlReader.Close()
            sqlReader = Nothing

            If Rows.Count() = 0 Then pExecResult.Result = RESULTTYPE.EMPTY Else pExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If sqlReader IsNot Nothing Then sqlReader.Close()
            pExecResult.MessageException = ex.Message
            pExecResult.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then SqlCmd.Connection.Close() : SqlCmd.Dispose()

        LastExecutionResult = pExecResult
        Return pExecResult
    End Function

    Public Function [GetDataFilter](ByVal Filter As String) As ExecutionResult
        Dim pExecResult As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim sqlReader As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            ' Filter is substituted as text into the {0} placeholder, and no parameter is bound
            ' for it.
            SqlCmd.CommandText = String.Format(FProcess_PengirimanPaketSAF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_PengirimanPaketSAF, Filter)
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                sqlReader = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                sqlReader = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            pExecResult.IsHasResult = AssignResult(sqlReader)
            sqlReader.Close()
            sqlReader = Nothing

            If Rows.Count() = 0 Then pExecResult.Result = RESULTTYPE.EMPTY Else pExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If sqlReader IsNot Nothing Then sqlReader.Close()
            pExecResult.MessageException = ex.Message
            pExecResult.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then SqlCmd.Connection.Close() : SqlCmd.Dispose()

        LastExecutionResult = pExecResult
        Return pExecResult
    End Function

    Public Function [GetDataFilterTopN](ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim pExecResult As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim sqlReader As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            ' Filter fills {0} and NumberOfRows fills {1}. For example, NumberOfRows 25 is written
            ' into the command text as the characters 25.
            SqlCmd.CommandText = String.Format(FProcess_PengirimanPaketSAFTOPN, Filter, NumberOfRows)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_PengirimanPaketSAFTOPN, Filter, NumberOfRows)
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                sqlReader = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                sqlReader = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            pExecResult.IsHasResult = AssignResult(sqlReader)
            sqlReader.Close()
            sqlReader = Nothing

            If Rows.Count() = 0 Then pExecResult.Result = RESULTTYPE.EMPTY Else pExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If sqlReader IsNot Nothing Then sqlReader.Close()
            pExecResult.MessageException = ex.Message
            pExecResult.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then SqlCmd.Connection.Close() : SqlCmd.Dispose()

        LastExecutionResult = pExecResult
        Return pExecResult
    End Function

End Class
