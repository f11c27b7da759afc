Imports System.Data.SqlClient


Public Class Security_MobileUser
    ''' <summary>
    ''' Used only when no SqlTrans was passed in. Each method then opens its own SqlConnection from
    ''' this string and closes it before returning.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the own-connection path. With CloseConnection, closing the
    ''' reader also closes the connection, so the explicit Close that follows finds it already
    ''' closed. The transaction path ignores it, because that connection must stay open for the
    ''' caller's later commands.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of each method that runs a command or bulk copy, so the last outcome
    ''' can be read later. Update's early exit on an empty key leaves it unchanged.
    ''' </summary>
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    ''' <summary>
    ''' Filled by AssignResult and replaced by reads, inserts, updates and deletes alike. After a
    ''' delete it holds the rows as they were just before removal.
    ''' </summary>
    Public Rows As List(Of Security_MobileUserRow) = New List(Of Security_MobileUserRow)
    ''' <summary>
    ''' Buffer for the edit cycle: BeginUpdate fills it from the database, the caller changes its
    ''' fields, and Update writes all eight columns back from it, including a possibly changed
    ''' UserId.
    ''' </summary>
    Public UpdateRow As Security_MobileUserRow = New Security_MobileUserRow
    ''' <summary>
    ''' Queue for BulkInsert. It is cleared only after a copy succeeds, so on failure the queued
    ''' rows stay for another attempt.
    ''' </summary>
    Public InsertRow As List(Of Security_MobileUserRow) = New List(Of Security_MobileUserRow)
    ''' <summary>
    ''' Rename pairs for the DataTable property, rebuilt by PrepareNewColName on each read of that
    ''' property.
    ''' </summary>
    Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)
    ''' <summary>
    ''' When set, every command runs on this object's shared SqlCmd inside the caller's transaction.
    ''' This class then never opens, closes or disposes that connection.
    ''' </summary>
    Private SqlTransObj As SqlTrans

    ''' <summary>
    ''' Key of the row being edited. BeginUpdate sets it, and a successful Update moves it to the
    ''' new UserId, so chained Updates keep targeting the same row.
    ''' </summary>
    Private pkUserId As String = Nothing

    Private FSecurity_MobileUserSA As String = "SELECT [UserId], [DeviceId], [DeviceName], [LastStatus], [CB], [CO], [MB], [MO] FROM [Security_MobileUser];"
    ''' <summary>
    ''' {0} receives the caller's SQL condition text exactly as given, with no parameters, so any
    ''' values inside it must already be quoted by the caller.
    ''' </summary>
    Private FSecurity_MobileUserSAF As String = "SELECT [UserId], [DeviceId], [DeviceName], [LastStatus], [CB], [CO], [MB], [MO] FROM [Security_MobileUser] WHERE {0};"
    ''' <summary>
    ''' {0} is the condition and {1} the row limit. For example, Filter "1 = 1" with 10 produces
    ''' "SELECT TOP 10 ... WHERE 1 = 1;".
    ''' </summary>
    Private FSecurity_MobileUserSAFTOPN As String = "SELECT TOP {1} [UserId], [DeviceId], [DeviceName], [LastStatus], [CB], [CO], [MB], [MO] FROM [Security_MobileUser] WHERE {0};"
    ''' <summary>
    ''' Single-key read shared by GetDataByKey and BeginUpdate.
    ''' </summary>
    Private FSecurity_MobileUserSK As String = "SELECT [UserId], [DeviceId], [DeviceName], [LastStatus], [CB], [CO], [MB], [MO] FROM [Security_MobileUser] WHERE [UserId] = @pUserId;"
    ''' <summary>
    ''' The INSERT yields no result set, so the reader's first result set is the trailing SELECT.
    ''' AssignResult can therefore load the row as it now sits in the table.
    ''' </summary>
    Private FSecurity_MobileUserI As String = "INSERT INTO [Security_MobileUser] ([UserId], [DeviceId], [DeviceName], [LastStatus], [CB], [CO], [MB], [MO]) VALUES (@pUserId, @pDeviceId, @pDeviceName, @pLastStatus, @pCB, @pCO, @pMB, @pMO); SELECT [UserId], [DeviceId], [DeviceName], [LastStatus], [CB], [CO], [MB], [MO] FROM [Security_MobileUser] WHERE [UserId] = @pUserId;"
    ''' <summary>
    ''' The SELECT runs before the DELETE, so the reader returns the row about to be removed.
    ''' Closing the reader lets the rest of the batch, the DELETE, finish.
    ''' </summary>
    Private FSecurity_MobileUserD As String = "SELECT [UserId], [DeviceId], [DeviceName], [LastStatus], [CB], [CO], [MB], [MO] FROM [Security_MobileUser] WHERE [UserId] = @pUserId; DELETE FROM [Security_MobileUser] WHERE [UserId] = @pUserId;"
    ''' <summary>
    ''' {0} appears twice, so the SELECT and the DELETE use the same condition and Rows lists
    ''' exactly the rows that were targeted.
    ''' </summary>
    Private FSecurity_MobileUserDF As String = "SELECT [UserId], [DeviceId], [DeviceName], [LastStatus], [CB], [CO], [MB], [MO] FROM [Security_MobileUser] WHERE {0}; DELETE FROM [Security_MobileUser] WHERE {0};"
    Private FSecurity_MobileUserT As String = "TRUNCATE TABLE [Security_MobileUser];"
    Private FSecurity_MobileUserU As String = "UPDATE [Security_MobileUser] SET [UserId] = @ppkUserId, [DeviceId] = @pDeviceId, [DeviceName] = @pDeviceName, [LastStatus] = @pLastStatus, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [UserId] = @pkUserId; SELECT [UserId], [DeviceId], [DeviceName], [LastStatus], [CB], [CO], [MB], [MO] FROM [Security_MobileUser] WHERE [UserId] = @ppkUserId;"
    ''' <summary>
    ''' The SELECT runs before the UPDATE, so Rows gets pre-update values. {1} is raw SET text such
    ''' as "[LastStatus] = 'X'". If the SET changes a column used in {0}, Rows still lists the rows
    ''' that matched beforehand.
    ''' </summary>
    Private FSecurity_MobileUserUF As String = "SELECT [UserId], [DeviceId], [DeviceName], [LastStatus], [CB], [CO], [MB], [MO] FROM [Security_MobileUser] WHERE {0}; UPDATE [Security_MobileUser] SET {1} WHERE {0};"

    Public ReadOnly Property Row As Security_MobileUserRow
        Get
            ' Throws ArgumentOutOfRangeException when Rows is empty; check RowCount or an EMPTY
            ' result first.
            Return Rows(0)
        End Get
    End Property

    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property


    ''' <summary>
    ''' Builds a new table from Rows on each read, so later changes to Rows do not reach a table
    ''' already returned.
    ''' </summary>
    Public ReadOnly Property Security_MobileUserDataTable As DataTable
        Get
            Dim DT As New DataTable("Security_MobileUser")

            ' Column order must match the argument order of DT.Rows.Add below. CO and MO are
            ' DateTime, all other columns are String.
            DT.Columns.Add("UserId", GetType(String))
            DT.Columns.Add("DeviceId", GetType(String))
            DT.Columns.Add("DeviceName", GetType(String))
            DT.Columns.Add("LastStatus", GetType(String))
            DT.Columns.Add("CB", GetType(String))
            DT.Columns.Add("CO", GetType(DateTime))
            DT.Columns.Add("MB", GetType(String))
            DT.Columns.Add("MO", GetType(DateTime))
            For Each MyRow As Security_MobileUserRow In Rows
                DT.Rows.Add(MyRow.UserId, MyRow.DeviceId, MyRow.DeviceName, MyRow.LastStatus, MyRow.CB, MyRow.CO, MyRow.MB, MyRow.MO)
            Next

            ' Refreshes the rename pairs, then Common.ReplaceColumnName applies them, so for
            ' example "DeviceName" is returned as "Device Name".
            PrepareNewColName()
            Return Common.ReplaceColumnName(DT, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Clearing first keeps repeated DataTable reads from piling up duplicate pairs.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("UserId", "User Id"))
        SubColNameList.Add(New SubsColName("DeviceId", "Device Id"))
        SubColNameList.Add(New SubsColName("DeviceName", "Device Name"))
        SubColNameList.Add(New SubsColName("LastStatus", "Last Status"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub

    ''' <summary>
    ''' Connection-string mode: every call opens and closes its own connection.
    ''' </summary>
    Sub New(pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode: ConnectionString stays empty and every command goes through the given
    ''' SqlTrans's SqlCmd.
    ''' </summary>
    Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Loads the whole table into Rows. The result is EMPTY for zero rows, SUCCESS otherwise, and
    ''' FAILED with the exception message if execution or reading throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        ' Opening the connection sits outside the Try, so an open failure throws to the caller
        ' instead of returning FAILED.
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FSecurity_MobileUserSA
            cmd.Connection.Open()
        Else
            ' The shared command is reconfigured on each call, so whatever text and timeout an
            ' earlier call left on it are overwritten here.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_MobileUserSA
        End If

        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Removes parameters left on the shared command by an earlier call, since this
                ' query takes none.
                SqlTransObj.SqlCmd.Parameters.Clear()

                dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' Rows is only replaced inside AssignResult, so after a failure it may still hold the
            ' previous call's rows, or some rows read before the error.
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        ' Only the own-connection path is torn down; a transaction's connection and command stay
        ' with their owner.
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Unlike Insert, a Nothing key is sent as is rather than converted to DBNull.
    ''' </summary>
    Public Function GetDataByKey(pUserId As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FSecurity_MobileUserSK
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_MobileUserSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pUserId

                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pUserId

                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' An empty Filter leaves "WHERE ;" in the text, which the server rejects, so the call returns
    ''' FAILED.
    ''' </summary>
    Public Function GetDataFilter(Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = String.Format(FSecurity_MobileUserSAF, Filter)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_MobileUserSAF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()

                dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    Public Function GetDataFilterTopN(Filter As String, NumberOfRows As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            ' NumberOfRows is formatted as plain digits, e.g. 5 gives "SELECT TOP 5".
            cmd.CommandText = String.Format(FSecurity_MobileUserSAFTOPN, Filter, NumberOfRows)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_MobileUserSAFTOPN, Filter, NumberOfRows)
        End If

        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Parameters are untyped, so each value is converted at execution to the SqlDbType declared
    ''' for it below.
    ''' </summary>
    Public Function Insert(pUserId, pDeviceId, pDeviceName, pLastStatus, pCB, pCO, pMB, pMO) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FSecurity_MobileUserI
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_MobileUserI
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' Parameters are addressed by index, so each Add must stay in step with the index
                ' used on the line after it.
                cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                ' IIf evaluates both branches, which is harmless here since both are plain values.
                ' A Nothing argument becomes DBNull, so the column is written as NULL.
                cmd.Parameters(0).Value = IIf(pUserId Is Nothing, DBNull.Value, pUserId)
                cmd.Parameters.Add("@pDeviceId", SqlDbType.VarChar)
                cmd.Parameters(1).Value = IIf(pDeviceId Is Nothing, DBNull.Value, pDeviceId)
                cmd.Parameters.Add("@pDeviceName", SqlDbType.VarChar)
                cmd.Parameters(2).Value = IIf(pDeviceName Is Nothing, DBNull.Value, pDeviceName)
                cmd.Parameters.Add("@pLastStatus", SqlDbType.VarChar)
                cmd.Parameters(3).Value = IIf(pLastStatus Is Nothing, DBNull.Value, pLastStatus)
                cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                cmd.Parameters(4).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                cmd.Parameters(5).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                cmd.Parameters(6).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                cmd.Parameters(7).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)

                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pUserId Is Nothing, DBNull.Value, pUserId)
                SqlTransObj.SqlCmd.Parameters.Add("@pDeviceId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pDeviceId Is Nothing, DBNull.Value, pDeviceId)
                SqlTransObj.SqlCmd.Parameters.Add("@pDeviceName", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pDeviceName Is Nothing, DBNull.Value, pDeviceName)
                SqlTransObj.SqlCmd.Parameters.Add("@pLastStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pLastStatus Is Nothing, DBNull.Value, pLastStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)

                dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' Rows receives the inserted row from the trailing SELECT. SUCCESS is set whenever
            ' nothing throws, and IsHasResult tells whether the row was read back.
            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' On success Rows holds the deleted row. A key with no match still gives SUCCESS, with
    ''' IsHasResult False and Rows empty.
    ''' </summary>
    Public Function DeleteByKey(pUserId As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FSecurity_MobileUserD
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_MobileUserD
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pUserId

                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pUserId

                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Deletes every row matching Filter. Rows is filled with those rows as they were before
    ''' deletion, and zero matches still counts as SUCCESS.
    ''' </summary>
    Public Function DeleteFilter(Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = String.Format(FSecurity_MobileUserDF, Filter)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_MobileUserDF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' TRUNCATE returns no result set, so AssignResult leaves Rows empty and IsHasResult False even
    ''' when the table was emptied.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FSecurity_MobileUserT
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_MobileUserT
        End If

        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Starts an edit. The matching row goes into UpdateRow, not Rows, and Rows is cleared.
    ''' IsHasResult is not set here; an EMPTY result is the signal that the key was not found.
    ''' </summary>
    Public Function BeginUpdate(pUserId As String) As ExecutionResult
        ' Stored before the query runs, so even when the row is missing or the read fails, a
        ' following Update targets this key.
        pkUserId = pUserId
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FSecurity_MobileUserSK
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_MobileUserSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pUserId

                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pUserId

                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Rows.Clear()
            ' A fresh UpdateRow means a missing key leaves every field Nothing instead of values
            ' from an earlier edit.
            UpdateRow = New Security_MobileUserRow
            Result.Result = RESULTTYPE.EMPTY

            ' The key is expected to match one row; if more come back, each overwrites the same
            ' UpdateRow and the last one wins.
            While dr.Read()
                ' UserId is taken without a DBNull check, since the row was matched on that
                ' column.
                UpdateRow.UserId = dr(0)
                UpdateRow.DeviceId = IIf(dr.IsDBNull(1), Nothing, dr(1))
                UpdateRow.DeviceName = IIf(dr.IsDBNull(2), Nothing, dr(2))
                UpdateRow.LastStatus = IIf(dr.IsDBNull(3), Nothing, dr(3))
                UpdateRow.CB = IIf(dr.IsDBNull(4), Nothing, dr(4))
                UpdateRow.CO = IIf(dr.IsDBNull(5), Nothing, dr(5))
                UpdateRow.MB = IIf(dr.IsDBNull(6), Nothing, dr(6))
                UpdateRow.MO = IIf(dr.IsDBNull(7), Nothing, dr(7))
                Result.Result = RESULTTYPE.SUCCESS
            End While

            dr.Close()
            dr = Nothing
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Writes UpdateRow back to the row keyed by pkUserId, so BeginUpdate must come first. Example:
    ''' BeginUpdate("u1"), set UpdateRow.UserId = "u2", then Update. This runs UPDATE ... SET
    ''' [UserId]='u2' ... WHERE [UserId]='u1', reads back by 'u2', and leaves pkUserId as "u2".
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' In VB, a String compared with = Nothing is also true for "". An empty key therefore
        ' returns a blank ExecutionResult without touching the database or LastExecutionResult.
        If (pkUserId = Nothing) Then
            Return New ExecutionResult
        End If

        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FSecurity_MobileUserU
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_MobileUserU
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' Runs on its own separate connection and reloads Rows and LastExecutionResult
                ' before this update executes. Only the own-connection path makes this call.
                GetDataByKey(pkUserId)

                ' Indexes 0 to 8 follow this Add order. @pkUserId is the old key and @ppkUserId is
                ' the key after the edit.
                cmd.Parameters.Add("@pkUserId", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pkUserId

                cmd.Parameters.Add("@ppkUserId", SqlDbType.VarChar)
                cmd.Parameters(1).Value = UpdateRow.UserId

                cmd.Parameters.Add("@pDeviceId", SqlDbType.VarChar)
                cmd.Parameters(2).Value = IIf(UpdateRow.DeviceId Is Nothing, DBNull.Value, UpdateRow.DeviceId)

                cmd.Parameters.Add("@pDeviceName", SqlDbType.VarChar)
                cmd.Parameters(3).Value = IIf(UpdateRow.DeviceName Is Nothing, DBNull.Value, UpdateRow.DeviceName)

                cmd.Parameters.Add("@pLastStatus", SqlDbType.VarChar)
                cmd.Parameters(4).Value = IIf(UpdateRow.LastStatus Is Nothing, DBNull.Value, UpdateRow.LastStatus)

                cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                cmd.Parameters(5).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)

                cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                cmd.Parameters(6).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)

                cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                cmd.Parameters(7).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)

                cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                cmd.Parameters(8).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)

                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Same nine parameters as the own-connection branch, added in the same order after
                ' clearing what earlier calls left on the shared command.
                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pkUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkUserId

                SqlTransObj.SqlCmd.Parameters.Add("@ppkUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.UserId

                SqlTransObj.SqlCmd.Parameters.Add("@pDeviceId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.DeviceId Is Nothing, DBNull.Value, UpdateRow.DeviceId)

                SqlTransObj.SqlCmd.Parameters.Add("@pDeviceName", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.DeviceName Is Nothing, DBNull.Value, UpdateRow.DeviceName)

                SqlTransObj.SqlCmd.Parameters.Add("@pLastStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.LastStatus Is Nothing, DBNull.Value, UpdateRow.LastStatus)

                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)

                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)

                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)

                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)

                dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' Rows ends up holding the row as read back under its new key. IsHasResult False means
            ' no row now carries that key.
            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            ' Follows the rename so a second Update without a new BeginUpdate still finds the row.
            pkUserId = UpdateRow.UserId

            ' SUCCESS only means nothing threw; a WHERE matching no row also reaches here.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    ''' Filter fills {0} twice and SetValues fills {1}, both as raw SQL text. Rows receives the
    ''' matched rows before the change, and SUCCESS does not depend on how many rows changed.
    ''' </summary>
    Public Function UpdateFilter(Filter As String, SetValues As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = String.Format(FSecurity_MobileUserUF, Filter, SetValues)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_MobileUserUF, Filter, SetValues)
        End If

        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' This command takes no parameters, so clearing keeps parameters from an earlier
                ' call off the batch.
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Sends every queued InsertRow entry in one bulk copy, either on a new connection or inside
    ''' the caller's transaction. Rows is not touched.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As New ExecutionResult

        Try
            Dim MyDT As DataTable = New DataTable("Security_MobileUser")

            ' Columns are added without a type, so they default to String. With no column
            ' mappings, SqlBulkCopy matches by position, so this order must follow the table's
            ' column order.
            MyDT.Columns.Add("UserId")
            MyDT.Columns.Add("DeviceId")
            MyDT.Columns.Add("DeviceName")
            MyDT.Columns.Add("LastStatus")
            MyDT.Columns.Add("CB")
            MyDT.Columns.Add("CO")
            MyDT.Columns.Add("MB")
            MyDT.Columns.Add("MO")

            For Each r In InsertRow
                ' Each RowArray must supply the eight values in the same order as the columns
                ' above.
                MyDT.Rows.Add(r.RowArray)
            Next

            If SqlTransObj Is Nothing Then
                ' The Using blocks close the connection and release the bulk copy even if
                ' WriteToServer throws; the Catch below then reports FAILED.
                Using Scn As New SqlConnection(ConnectionString)
                    Scn.Open()

                    Using bc As SqlBulkCopy = New SqlBulkCopy(Scn)
                        bc.DestinationTableName = "Security_MobileUser"
                        bc.WriteToServer(MyDT)
                    End Using

                    MyDT.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                    InsertRow.Clear()
                    ' Exit Try skips the transaction copy below, which relies on SqlTransObj being
                    ' set.
                    Exit Try
                End Using
            End If

            ' Uses the transaction's connection and transaction, so the copied rows commit or roll
            ' back together with the caller's other work.
            Using bc As SqlBulkCopy = New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                bc.DestinationTableName = "Security_MobileUser"
                bc.WriteToServer(MyDT)
            End Using

            MyDT.Dispose()
            Result.Result = RESULTTYPE.SUCCESS
            InsertRow.Clear()
        Catch ex As Exception

            ' On failure InsertRow keeps its rows, so calling BulkInsert again resends the whole
            ' queue.
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Returns True when a row with this UserId exists, meaning the key is already in use. As a
    ''' side effect, Rows and LastExecutionResult are replaced by GetDataByKey.
    ''' </summary>
    Public Function IsKeyAvailable(pUserId As String) As Boolean
        Try
            ' GetDataByKey sets IsHasResult only after its read succeeds, so a failed lookup
            ' returns whatever value the fresh result starts with.
            If GetDataByKey(pUserId).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Rethrows what GetDataByKey lets escape, such as a failure to open the connection,
            ' which happens outside that method's Try.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Shared mapper from reader to Rows. It clears Rows, then reads only the current result set;
    ''' later statements in the batch run when the caller closes the reader. Ordinals 0 to 7 follow
    ''' the SELECT column order used in every template above.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read
            Dim Row As New Security_MobileUserRow

            ' UserId is copied without a DBNull check; the other columns become Nothing when NULL.
            Row.UserId = Dr(0)
            Row.DeviceId = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            Row.DeviceName = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
            Row.LastStatus = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            Row.CB = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            Row.CO = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
            Row.MB = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
            Row.MO = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            Rows.Add(Row)
        End While
        ' For example, two rows read gives True and RowCount 2; none gives False and an empty
        ' Rows, which the read methods report as EMPTY.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
