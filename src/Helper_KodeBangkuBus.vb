Imports System.Data.SqlClient

''' <summary>
''' Seat-code prefix (KodeBangku) of a bus type. Read only.
''' </summary>
Public Class Helper_KodeBangkuBus

    ''' <summary>
    ''' This is used only when the instance is built with a connection string. Each GetDataByKey
    ''' call then opens and closes its own connection.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' This applies only in connection-string mode. Closing the reader also closes the connection,
    ''' so the later explicit Close finds it already shut.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Every GetDataByKey call replaces this, so it reflects only the latest query.
    ''' </summary>
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    Public Rows As List(Of Helper_KodeBangkuBusRow) = New List(Of Helper_KodeBangkuBusRow)
    Public UpdateRow As Helper_KodeBangkuBusRow = New Helper_KodeBangkuBusRow
    Public InsertRow As List(Of Helper_KodeBangkuBusRow) = New List(Of Helper_KodeBangkuBusRow)
    ''' <summary>
    ''' When set, queries run on the command this SqlTrans exposes and share whatever connection and
    ''' transaction that command carries. This class never opens, closes or disposes it.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' AssignResult reads columns by index in this order: 0 is KodeTipeBus, 1 is KodeBangku.
    ''' </summary>
    Private FHelper_KodeBangkuBusSK As String = "SELECT [KodeTipeBus], [KodeBangku] FROM [Helper_KodeBangkuBus] WHERE [KodeTipeBus] = @pKodeTipeBus;"

    ReadOnly Property Row() As Helper_KodeBangkuBusRow
        Get
            ' This throws ArgumentOutOfRangeException when Rows is empty, so read it only after a
            ' SUCCESS result.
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

    Public Function GetDataByKey(pKodeTipeBus As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        ' Open runs before the Try. A bad connection string or an unreachable server therefore
        ' throws to the caller instead of returning FAILED.
        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FHelper_KodeBangkuBusSK
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FHelper_KodeBangkuBusSK

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Cmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeTipeBus
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' The shared command may still hold parameters from an earlier query. Clearing
                ' them keeps @pKodeTipeBus as the only one, which Parameters(0) relies on.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeTipeBus
                ' No CommandBehavior is passed here, so closing the reader leaves the shared
                ' connection open for the next command.
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            ' The reader must be closed before its connection can run another command.
            Reader.Close()
            Reader = Nothing

            ' This decides from Rows, not from the reader. For example, zero rows gives EMPTY and
            ' one row gives SUCCESS.
            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            ' If ExecuteReader threw, AssignResult never ran and Rows still holds the previous
            ' call's rows. Check Result before reading them.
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

            Dim R As Helper_KodeBangkuBusRow = New Helper_KodeBangkuBusRow
            ' This value is read without a DBNull check, so a null key would throw. GetDataByKey
            ' would then report FAILED.
            R.KodeTipeBus = Dr(0)
            ' A null KodeBangku is stored as Nothing instead of failing the read.
            R.KodeBangku = If((Dr.IsDBNull(1)), Nothing, Dr(1))
            Rows.Add(R)

        End While

        If (Rows.Count > 0) Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
