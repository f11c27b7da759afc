Imports System.Data.SqlClient

''' <summary>
''' Drop-off points, the counterpart of Administration_PickupPoint, keyed by KodeDestinasi.
''' </summary>
Public Class Administration_DestinationPoint

    Public ConnectionString As String = ""
    ''' <summary>
    ''' Applied only when this object opens its own connection. With CloseConnection, closing the
    ''' reader also closes that connection.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    ''' <summary>
    ''' Filled by AssignResult from either query method and cleared at the start of each read, so it
    ''' reflects only the latest call.
    ''' </summary>
    Public Rows As List(Of Administration_DestinationPointRow) = New List(Of Administration_DestinationPointRow)
    Public UpdateRow As Administration_DestinationPointRow = New Administration_DestinationPointRow
    Public InsertRow As List(Of Administration_DestinationPointRow) = New List(Of Administration_DestinationPointRow)
    Private SqlTransObj As SqlTrans
    Private FAdministration_DestinationPointSK As String = "SELECT [KodeDestinasi], [DestinationPoint], [AlamatDestinationPoint], [DetailKontak], [NamaPIC], [CB], [CO], [MB], [MO] FROM [Administration_DestinationPoint] WHERE [KodeDestinasi] = @pKodeDestinasi;"
    ''' <summary>
    ''' The {0} slot receives the caller's filter text through String.Format. The column list is the
    ''' same as in the keyed query, so one AssignResult serves both.
    ''' </summary>
    Private FAdministration_DestinationPointSAF As String = "SELECT [KodeDestinasi], [DestinationPoint], [AlamatDestinationPoint], [DetailKontak], [NamaPIC], [CB], [CO], [MB], [MO] FROM [Administration_DestinationPoint] WHERE {0};"

    ReadOnly Property Row() As Administration_DestinationPointRow
        Get
            ' Throws ArgumentOutOfRangeException when Rows is empty, so check RowCount or an EMPTY
            ' result before reading it.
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
        ' Uses the caller's SqlTrans and reuses its SqlCmd. This class never opens or closes that
        ' connection.
        SqlTransObj = pSqlTransaction
    End Sub

    Public Function GetDataByKey(pKodeDestinasi As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FAdministration_DestinationPointSK
            ' Opened before the Try, so a connection failure escapes as an exception instead of
            ' becoming FAILED.
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_DestinationPointSK

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeDestinasi
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' Clears parameters left on the shared command by an earlier call, so
                ' Parameters(0) is @pKodeDestinasi.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeDestinasi
                ' Without CloseConnection, closing this reader leaves the shared connection open
                ' for later commands in the transaction.
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing

            ' One matching point gives SUCCESS; no match gives EMPTY, with IsHasResult False.
            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If Reader IsNot Nothing Then Reader.Close()
            Result.MessageException = ex.Message
            ' A failure before AssignResult leaves Rows with the previous call's contents.
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            ' Only runs on the self-opened path. Close is a no-op if the reader already closed the
            ' connection.
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Runs the same SELECT with a caller-written WHERE condition instead of a key, using the same
    ''' two connection modes and the same EMPTY, SUCCESS and FAILED outcomes as GetDataByKey.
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
            ' Filter is inserted verbatim and no parameters are bound, so it must be a complete
            ' SQL condition. For example, "[NamaPIC] IS NOT NULL" gives "... WHERE [NamaPIC] IS
            ' NOT NULL;". An empty Filter gives "WHERE ;", which the server rejects at execution,
            ' ending as FAILED.
            Cmd.CommandText = String.Format(FAdministration_DestinationPointSAF, Filter)
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_DestinationPointSAF, Filter)

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                ' The command text was set before the Try, but errors in it surface only here,
                ' inside the Try, so they become FAILED rather than exceptions.
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' Parameters are cleared even though none are added, so ones left by an earlier
                ' keyed call are not sent with this text.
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

    Public Function AssignResult(Dr As SqlClient.SqlDataReader) As Boolean

        Rows.Clear()

        While Dr.Read

            Dim R As Administration_DestinationPointRow = New Administration_DestinationPointRow
            ' The key column has no IsDBNull check, so a null key fails the String conversion and
            ' the call ends as FAILED.
            R.KodeDestinasi = Dr(0)
            ' The remaining columns map DBNull to Nothing, leaving strings as Nothing and CO and
            ' MO without a value.
            R.DestinationPoint = If((Dr.IsDBNull(1)), Nothing, Dr(1))
            R.AlamatDestinationPoint = If((Dr.IsDBNull(2)), Nothing, Dr(2))
            R.DetailKontak = If((Dr.IsDBNull(3)), Nothing, Dr(3))
            R.NamaPIC = If((Dr.IsDBNull(4)), Nothing, Dr(4))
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
