Imports System.Data.SqlClient

''' <summary>
''' Application settings, one row per ConfigKey. Callers read ConfigValue after GetDataByKey.
''' </summary>
Public Class Security_AppConfig

    Public ConnectionString As String = ""
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    Public Rows As List(Of Security_AppConfigRow) = New List(Of Security_AppConfigRow)
    Public UpdateRow As Security_AppConfigRow = New Security_AppConfigRow
    Public InsertRow As List(Of Security_AppConfigRow) = New List(Of Security_AppConfigRow)
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' The key is sent as a VarChar parameter rather than being placed in the text. Nothing here
    ''' enforces one row per key: duplicates would all land in Rows, and Row would return the first.
    ''' </summary>
    Private FSecurity_AppConfigSK As String = "SELECT [ConfigKey], [ConfigValue], [AvailableValue] FROM [Security_AppConfig] WHERE [ConfigKey] = @pConfigKey;"

    ReadOnly Property Row() As Security_AppConfigRow
        Get
            ' Throws when the key was not found, so read Row only after GetDataByKey returns
            ' SUCCESS or RowCount is above zero.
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
    ''' Runs the single-key query on either its own connection or the shared SqlTrans command, and
    ''' fills Rows through AssignResult. The outcome is both returned and stored in
    ''' LastExecutionResult.
    ''' </summary>
    Public Function GetDataByKey(pConfigKey As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FSecurity_AppConfigSK
            ' Opened outside the Try, so a connection failure is thrown as an exception rather
            ' than returned as FAILED.
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_AppConfigSK

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                ' A freshly created command has no parameters, so this one lands at index 0.
                Cmd.Parameters.Add("@pConfigKey", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pConfigKey
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' Clearing first ensures Parameters(0) is @pConfigKey and that no parameter left
                ' by an earlier query on the shared command is sent.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pConfigKey", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pConfigKey
                ' No CommandBehavior is passed, so closing the reader leaves the transaction's
                ' connection open for later commands.
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing

            ' A missing key gives EMPTY, not FAILED. A found key whose ConfigValue is DBNull still
            ' gives SUCCESS, with ConfigValue Nothing.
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

    Public Function AssignResult(Dr As SqlClient.SqlDataReader) As Boolean

        Rows.Clear()

        While Dr.Read

            Dim R As Security_AppConfigRow = New Security_AppConfigRow
            ' ConfigKey is read without a DBNull test; ConfigValue and AvailableValue become
            ' Nothing for DBNull.
            R.ConfigKey = Dr(0)
            R.ConfigValue = If((Dr.IsDBNull(1)), Nothing, Dr(1))
            R.AvailableValue = If((Dr.IsDBNull(2)), Nothing, Dr(2))
            Rows.Add(R)

        End While

        If (Rows.Count > 0) Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
