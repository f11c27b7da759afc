Imports System.Data.SqlClient

''' <summary>
''' API keys accepted by the JaldeBex API. A key is valid when a row with that ApiKey exists.
''' </summary>
Public Class Security_ApiKey

    Public ConnectionString As String = ""
    ''' <summary>
    ''' With CloseConnection, closing the reader also closes the connection GetDataFilterTopN
    ''' opened. The transaction path does not pass this value, so the shared connection stays open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    Public Rows As List(Of Security_ApiKeyRow) = New List(Of Security_ApiKeyRow)
    Public UpdateRow As Security_ApiKeyRow = New Security_ApiKeyRow
    Public InsertRow As List(Of Security_ApiKeyRow) = New List(Of Security_ApiKeyRow)
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' {0} takes a complete WHERE condition and {1} the row limit. For Filter "1=1" and
    ''' NumberOfRows 5, the text becomes SELECT TOP 5 ... WHERE 1=1;.
    ''' </summary>
    Private FSecurity_ApiKeySAFTOPN As String = "SELECT TOP {1} [ApiKey], [Description], [CB], [CO], [MB], [MO] FROM [Security_ApiKey] WHERE {0};"

    ReadOnly Property Row() As Security_ApiKeyRow
        Get
            ' Throws ArgumentOutOfRangeException when Rows is empty, so check RowCount or the
            ' returned result first.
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
    ''' Only the reference is kept; every query then runs on that object's SqlCmd instead of opening
    ''' its own connection.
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
            Cmd.CommandText = String.Format(FSecurity_ApiKeySAFTOPN, Filter, NumberOfRows)
            ' The connection is opened before the Try, so a connection failure is thrown to the
            ' caller instead of being returned as FAILED.
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_ApiKeySAFTOPN, Filter, NumberOfRows)

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' The shared command may still carry parameters from an earlier call; the
                ' formatted text needs none, so they are removed.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing

            ' NumberOfRows 0 returns no rows and ends as EMPTY. An SQL error, such as an empty
            ' Filter leaving WHERE ;, is caught below and ends as FAILED.
            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            ' Rows is cleared only when AssignResult starts, so after a failure it can still hold
            ' an earlier call's rows or a partial set.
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
    ''' Replaces Rows with every row the reader yields, taking columns by position 0 to 5 in SELECT
    ''' order. Returns True when at least one row was read.
    ''' </summary>
    Public Function AssignResult(Dr As SqlClient.SqlDataReader) As Boolean

        Rows.Clear()

        While Dr.Read

            Dim R As Security_ApiKeyRow = New Security_ApiKeyRow
            ' ApiKey is read without a DBNull test; the other five columns map DBNull to Nothing.
            R.ApiKey = Dr(0)
            R.Description = If((Dr.IsDBNull(1)), Nothing, Dr(1))
            R.CB = If((Dr.IsDBNull(2)), Nothing, Dr(2))
            R.CO = If((Dr.IsDBNull(3)), Nothing, Dr(3))
            R.MB = If((Dr.IsDBNull(4)), Nothing, Dr(4))
            R.MO = If((Dr.IsDBNull(5)), Nothing, Dr(5))
            Rows.Add(R)

        End While

        If (Rows.Count > 0) Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
