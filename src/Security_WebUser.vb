Imports System.Data.SqlClient

''' <summary>
''' Web (office and agent) user accounts. Each operation checks the caller against this table: UserId is the key,
''' Password holds the stored password hash, and Suspended/Active hold "Yes"/"No".
''' </summary>
Public Class Security_WebUser

    Public ConnectionString As String = ""
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    Public Rows As List(Of Security_WebUserRow) = New List(Of Security_WebUserRow)
    Public UpdateRow As Security_WebUserRow = New Security_WebUserRow
    Public InsertRow As List(Of Security_WebUserRow) = New List(Of Security_WebUserRow)
    Private SqlTransObj As SqlTrans
    Private FSecurity_WebUserSK As String = "SELECT [UserId], [Password], [UserFullName], [EmployeeCode], [UserProfileId], [BranchCode], [Suspended], [Active], [CB], [CO], [MB], [MO] FROM [Security_WebUser] WHERE [UserId] = @pUserId;"
    ''' <summary>
    ''' {0} receives the caller's WHERE condition verbatim, with no parameters, so Filter must be a
    ''' complete SQL boolean expression.
    ''' </summary>
    Private FSecurity_WebUserSAF As String = "SELECT [UserId], [Password], [UserFullName], [EmployeeCode], [UserProfileId], [BranchCode], [Suspended], [Active], [CB], [CO], [MB], [MO] FROM [Security_WebUser] WHERE {0};"
    ''' <summary>
    ''' Same twelve columns limited by TOP {1}. Formatting with "1=1" and 10 yields SELECT TOP 10
    ''' ... WHERE 1=1;.
    ''' </summary>
    Private FSecurity_WebUserSAFTOPN As String = "SELECT TOP {1} [UserId], [Password], [UserFullName], [EmployeeCode], [UserProfileId], [BranchCode], [Suspended], [Active], [CB], [CO], [MB], [MO] FROM [Security_WebUser] WHERE {0};"

    ReadOnly Property Row() As Security_WebUserRow
        Get
            ' Throws ArgumentOutOfRangeException when no user was found, so test the result or
            ' RowCount first.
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
    ''' All three query methods follow the same steps: prepare a command, read through AssignResult,
    ''' classify the result as EMPTY, SUCCESS or FAILED, then store it in LastExecutionResult. For
    ''' an unknown id, this one ends as EMPTY with Rows cleared.
    ''' </summary>
    Public Function GetDataByKey(pUserId As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        ' Without a SqlTrans, each call opens and later disposes its own connection. With one, the
        ' shared SqlCmd is reconfigured, replacing its previous CommandText and parameters.
        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FSecurity_WebUserSK
            ' Open is outside the Try, so a bad connection string or an unreachable server throws
            ' to the caller.
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_WebUserSK

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pUserId
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' Clearing makes @pUserId the only parameter, at index 0, on a command that other
                ' calls may have used.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pUserId
                ' Called without CloseConnection so the transaction's connection stays open after
                ' the reader closes.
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
            ' AssignResult may not have run or may have stopped midway, so Rows can keep a
            ' previous call's rows or a partial set while the result says FAILED.
            If Reader IsNot Nothing Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        ' Only a command this method created is closed and disposed; the SqlTrans command and its
        ' connection are left open.
        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        ' Also stored on FAILED, so the exception message stays available after the return value
        ' is discarded.
        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Returns every row matching Filter, with no row limit. An empty or malformed Filter makes the
    ''' SQL invalid and ends as FAILED.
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
            Cmd.CommandText = String.Format(FSecurity_WebUserSAF, Filter)
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_WebUserSAF, Filter)

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' The formatted text uses no parameters, so any left on the shared command are
                ' removed before executing.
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
    ''' Same as GetDataFilter but limited by TOP NumberOfRows. A value of 0 returns nothing and ends
    ''' as EMPTY, and a negative count is an SQL error ending as FAILED. With no ORDER BY, which
    ''' rows are returned is not defined.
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
            Cmd.CommandText = String.Format(FSecurity_WebUserSAFTOPN, Filter, NumberOfRows)
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_WebUserSAFTOPN, Filter, NumberOfRows)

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
    ''' Clears Rows and rebuilds it from the reader, mapping columns by position 0 to 11. The three
    ''' query texts must keep that column order. Returns True when any row was read.
    ''' </summary>
    Public Function AssignResult(Dr As SqlClient.SqlDataReader) As Boolean

        Rows.Clear()

        While Dr.Read

            Dim R As Security_WebUserRow = New Security_WebUserRow
            ' UserId has no DBNull test, while every other column turns DBNull into Nothing.
            R.UserId = Dr(0)
            ' Password is copied exactly as stored; nothing here compares or transforms it.
            R.Password = If((Dr.IsDBNull(1)), Nothing, Dr(1))
            R.UserFullName = If((Dr.IsDBNull(2)), Nothing, Dr(2))
            R.EmployeeCode = If((Dr.IsDBNull(3)), Nothing, Dr(3))
            R.UserProfileId = If((Dr.IsDBNull(4)), Nothing, Dr(4))
            R.BranchCode = If((Dr.IsDBNull(5)), Nothing, Dr(5))
            ' Suspended and Active are copied as stored strings; their values are not checked
            ' here.
            R.Suspended = If((Dr.IsDBNull(6)), Nothing, Dr(6))
            R.Active = If((Dr.IsDBNull(7)), Nothing, Dr(7))
            R.CB = If((Dr.IsDBNull(8)), Nothing, Dr(8))
            ' CO and MO become Nothing for DBNull and otherwise take the column's DateTime.
            R.CO = If((Dr.IsDBNull(9)), Nothing, Dr(9))
            R.MB = If((Dr.IsDBNull(10)), Nothing, Dr(10))
            R.MO = If((Dr.IsDBNull(11)), Nothing, Dr(11))
            Rows.Add(R)

        End While

        If (Rows.Count > 0) Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
