Imports System.Data.SqlClient

''' <summary>
''' Cities. KodeKota is the code held in Administration_RuteLayanan.Origin and .Destination.
''' </summary>
Public Class Administration_City

    Public ConnectionString As String = ""
    ''' <summary>
    ''' Used only when this object opens its own connection. With CloseConnection, closing the
    ''' reader also closes that connection.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    ''' <summary>
    ''' Filled by AssignResult and cleared at the start of each read, so it holds only the latest
    ''' result set.
    ''' </summary>
    Public Rows As List(Of Administration_CityRow) = New List(Of Administration_CityRow)
    Public UpdateRow As Administration_CityRow = New Administration_CityRow
    Public InsertRow As List(Of Administration_CityRow) = New List(Of Administration_CityRow)
    Private SqlTransObj As SqlTrans
    Private FAdministration_CitySK As String = "SELECT [KodeKota], [NamaKota], [Region], [CB], [CO], [MB], [MO] FROM [Administration_City] WHERE [KodeKota] = @pKodeKota;"

    ReadOnly Property Row() As Administration_CityRow
        Get
            ' Rows(0) throws ArgumentOutOfRangeException when Rows is empty, so check RowCount or
            ' an EMPTY result first.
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
        ' connection, and ConnectionString stays empty.
        SqlTransObj = pSqlTransaction
    End Sub

    Public Function GetDataByKey(pKodeKota As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FAdministration_CitySK
            ' The connection is opened before the Try, so a failure to connect escapes as an
            ' exception instead of becoming a FAILED result.
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_CitySK

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Cmd.Parameters.Add("@pKodeKota", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeKota
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' The shared SqlCmd may still carry parameters from an earlier call. Clearing them
                ' makes Parameters(0) refer to @pKodeKota.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKota", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeKota
                ' No CommandBehaviour is passed here, so closing the reader leaves the shared
                ' connection open for the rest of the transaction.
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing

            ' For example, a key that matches one city gives Rows.Count 1 and SUCCESS, while an
            ' unknown key gives 0 and EMPTY.
            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If Reader IsNot Nothing Then Reader.Close()
            Result.MessageException = ex.Message
            ' If the failure came before AssignResult ran, Rows still holds the rows from the
            ' previous call.
            Result.Result = RESULTTYPE.FAILED
        End Try

        ' Only a connection this method opened is closed here. Calling Close on a connection the
        ' reader has already closed does nothing.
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

            Dim R As Administration_CityRow = New Administration_CityRow
            ' The key column is read without an IsDBNull check, so a row with a null key fails the
            ' conversion to String and the call ends as FAILED.
            R.KodeKota = Dr(0)
            ' The other columns map DBNull to Nothing, which leaves strings as Nothing and the
            ' Date? fields CO and MO without a value.
            R.NamaKota = If((Dr.IsDBNull(1)), Nothing, Dr(1))
            R.Region = If((Dr.IsDBNull(2)), Nothing, Dr(2))
            R.CB = If((Dr.IsDBNull(3)), Nothing, Dr(3))
            R.CO = If((Dr.IsDBNull(4)), Nothing, Dr(4))
            R.MB = If((Dr.IsDBNull(5)), Nothing, Dr(5))
            R.MO = If((Dr.IsDBNull(6)), Nothing, Dr(6))
            Rows.Add(R)

        End While

        If (Rows.Count > 0) Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
