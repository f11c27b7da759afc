Imports System.Data.SqlClient

''' <summary>
''' Seat layout of a bus type: seat ordinal (NoUrut) and the printed seat code (NoBangku). Read only.
''' </summary>
Public Class Helper_NoBangkuBus

    ''' <summary>
    ''' This is used only without a SqlTrans. Each GetDataFilter call opens and closes its own
    ''' connection from it.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' This is honoured only in connection-string mode. It is ignored on the shared transaction
    ''' command.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    ''' <summary>
    ''' This holds the rows of the last query that reached AssignResult, which clears it first.
    ''' </summary>
    Public Rows As List(Of Helper_NoBangkuBusRow) = New List(Of Helper_NoBangkuBusRow)
    Public UpdateRow As Helper_NoBangkuBusRow = New Helper_NoBangkuBusRow
    Public InsertRow As List(Of Helper_NoBangkuBusRow) = New List(Of Helper_NoBangkuBusRow)
    ''' <summary>
    ''' When set, queries reuse this object's command. This class never opens, closes or disposes
    ''' it.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' {0} is replaced by Filter verbatim, so Filter must be a complete condition. An empty Filter
    ''' leaves "WHERE ;", which SQL Server rejects, and the call returns FAILED.
    ''' </summary>
    Private FHelper_NoBangkuBusSAF As String = "SELECT [NoUrut], [KodeTipeBus], [NoBangku] FROM [Helper_NoBangkuBus] WHERE {0};"

    ReadOnly Property Row() As Helper_NoBangkuBusRow
        Get
            ' This throws when Rows is empty, so use it only after a SUCCESS result.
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
    ''' Unlike Helper_KodeBangkuBus.GetDataByKey, no SQL parameters are bound here. All selection
    ''' comes from the Filter text.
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
            Cmd.CommandText = String.Format(FHelper_NoBangkuBusSAF, Filter)
            ' Open sits outside the Try, so connection failures throw to the caller rather than
            ' returning FAILED.
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FHelper_NoBangkuBusSAF, Filter)

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' Leftover parameters from an earlier query on the shared command are removed.
                ' This query needs none.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing

            ' Zero rows gives EMPTY and one or more gives SUCCESS, judged from Rows after
            ' AssignResult.
            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            ' If the query itself threw, Rows still holds the previous call's rows.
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

            Dim R As Helper_NoBangkuBusRow = New Helper_NoBangkuBusRow
            ' The If expression has type Integer, so a null NoUrut arrives as 0, not Nothing.
            R.NoUrut = If((Dr.IsDBNull(0)), Nothing, CInt(Dr(0)))
            ' This column has no DBNull check, so a null KodeTipeBus makes the call FAILED.
            R.KodeTipeBus = Dr(1)
            ' A null NoBangku stays Nothing.
            R.NoBangku = If((Dr.IsDBNull(2)), Nothing, Dr(2))
            Rows.Add(R)

        End While

        If (Rows.Count > 0) Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
