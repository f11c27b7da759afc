Imports System.Data.SqlClient
''' <summary>
''' Data-access wrapper for the Security_RealTimePosition table. Each operation either opens its own
''' connection from ConnectionString or reuses the command of a shared SqlTrans. Read results are
''' copied into Rows, and the outcome is stored in LastExecutionResult.
''' </summary>
Public Class Security_RealTimePosition
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Used only on the own-connection path, where it is passed to ExecuteReader. With
    ''' CloseConnection, closing the reader also closes the connection it opened. The
    ''' shared-transaction path calls ExecuteReader without it, so the caller's connection stays
    ''' open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = System.Data.CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of every operation, including BulkInsert. The exception is Update
    ''' when pkId is 0, which returns a fresh result without storing it here.
    ''' </summary>
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    ''' <summary>
    ''' Replaced by AssignResult after each SQL operation, so it holds only the rows from the most
    ''' recent call. BeginUpdate clears it and fills UpdateRow instead.
    ''' </summary>
    Public Rows As List(Of Security_RealTimePositionRow) = New List(Of Security_RealTimePositionRow)
    Public ReadOnly Property Row As Security_RealTimePositionRow
        Get
            ' Reads the first element of Rows. Use it only after a read that reported SUCCESS,
            ' because with an empty Rows the List indexer throws ArgumentOutOfRangeException.
            Return Rows(0)
        End Get
    End Property
    ''' <summary>
    ''' Holds the row loaded by BeginUpdate. The caller edits its fields, and Update then writes
    ''' every non-key column of it back under pkId.
    ''' </summary>
    Public UpdateRow As New Security_RealTimePositionRow
    ''' <summary>
    ''' Queue of rows for BulkInsert. It is cleared only after a successful bulk copy, so the rows
    ''' remain queued after a failure.
    ''' </summary>
    Public InsertRow As New List(Of Security_RealTimePositionRow)
    ''' <summary>
    ''' Pairs of database column names and display names consumed by Common.ReplaceColumnName.
    ''' PrepareNewColName rebuilds it each time.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    Public ReadOnly Property RowCount As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new DataTable on every get from the current Rows. It then renames the columns to
    ''' their display names, so callers see headers such as "User Id" rather than the database
    ''' names.
    ''' </summary>
    Public ReadOnly Property Security_RealTimePositionDataTable As DataTable
        Get
            Dim dt As New DataTable("Security_RealTimePosition")
            dt.Columns.Add("Id", GetType(Integer))
            dt.Columns.Add("UserId", GetType(String))
            dt.Columns.Add("RealTimeDateTime", GetType(DateTime))
            dt.Columns.Add("Latitude", GetType(String))
            dt.Columns.Add("Longitude", GetType(String))
            dt.Columns.Add("CO", GetType(DateTime))

            For Each R As Security_RealTimePositionRow In Rows
                ' Six slots, indices 0 to 5, in the same order as the column definitions above.
                ' Adding the array to dt.Rows maps each slot to the column at that position.
                Dim dr(5) As Object
                dr(0) = R.Id
                dr(1) = R.UserId
                dr(2) = R.RealTimeDateTime
                dr(3) = R.Latitude
                dr(4) = R.Longitude
                dr(5) = R.CO
                dt.Rows.Add(dr)
            Next
            ' Rebuilt just before the rename so the list always matches the six columns created
            ' above, whatever happened to it earlier.
            PrepareNewColName()
            Return Common.ReplaceColumnName(dt, SubColNameList)

        End Get
    End Property
    ''' <summary>
    ''' Clears the list before adding, so repeated calls never stack duplicate pairs. Each pair maps
    ''' a database name to a display name; for example, "RealTimeDateTime" maps to "Real Time Date
    ''' Time".
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("Id", "Id"))
        SubColNameList.Add(New SubsColName("UserId", "User Id"))
        SubColNameList.Add(New SubsColName("RealTimeDateTime", "Real Time Date Time"))
        SubColNameList.Add(New SubsColName("Latitude", "Latitude"))
        SubColNameList.Add(New SubsColName("Longitude", "Longitude"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
    End Sub

    ''' <summary>
    ''' When set, each operation writes its CommandText and parameters into this object's shared
    ''' SqlCmd. It runs the command there and does not close or dispose anything, so the owner of
    ''' the SqlTrans controls the connection and transaction.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Connection-string mode: each operation opens its own SqlConnection and closes it before
    ''' returning.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub
    ''' <summary>
    ''' Shared-transaction mode: ConnectionString stays empty. Every command runs on the SqlTrans
    ''' object's SqlCmd, and BulkInsert uses its SqlCon and SqlTrn.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub
    Private pkId As Integer = 0
    ''' <summary>
    ''' In every SELECT template the columns come in the same order: Id, UserId, RealTimeDateTime,
    ''' Latitude, Longitude, CO. AssignResult reads them by ordinal 0 to 5 and relies on this order.
    ''' {0} and {1} are filled by String.Format with caller text.
    ''' </summary>
    Private FSecurity_RealTimePositionSA As String = "SELECT [Id], [UserId], [RealTimeDateTime], [Latitude], [Longitude], [CO] FROM [Security_RealTimePosition];"
    Private FSecurity_RealTimePositionSAF As String = "SELECT [Id], [UserId], [RealTimeDateTime], [Latitude], [Longitude], [CO] FROM [Security_RealTimePosition] WHERE {0};"
    Private FSecurity_RealTimePositionSAFTOPN As String = "SELECT TOP {1} [Id], [UserId], [RealTimeDateTime], [Latitude], [Longitude], [CO] FROM [Security_RealTimePosition] WHERE {0};"
    Private FSecurity_RealTimePositionSK As String = "SELECT [Id], [UserId], [RealTimeDateTime], [Latitude], [Longitude], [CO] FROM [Security_RealTimePosition] WHERE [Id] = @pId;"
    ''' <summary>
    ''' After the INSERT, the batch re-selects the new row by SCOPE_IDENTITY(). Insert can therefore
    ''' load the stored row, including its server-generated Id, into Rows.
    ''' </summary>
    Private FSecurity_RealTimePositionI As String = "INSERT INTO [Security_RealTimePosition] ([UserId], [RealTimeDateTime], [Latitude], [Longitude], [CO]) VALUES (@pUserId, @pRealTimeDateTime, @pLatitude, @pLongitude, @pCO); SELECT [Id], [UserId], [RealTimeDateTime], [Latitude], [Longitude], [CO] FROM [Security_RealTimePosition] WHERE [Id] = SCOPE_IDENTITY();"
    ''' <summary>
    ''' The SELECT runs before the DELETE, so the reader returns the row as it was just before
    ''' removal.
    ''' </summary>
    Private FSecurity_RealTimePositionD As String = "SELECT [Id], [UserId], [RealTimeDateTime], [Latitude], [Longitude], [CO] FROM [Security_RealTimePosition] WHERE [Id] = @pId; DELETE FROM [Security_RealTimePosition] WHERE [Id] = @pId;"
    ''' <summary>
    ''' The same filter text fills both {0} slots. The rows returned are therefore those the DELETE
    ''' then removes.
    ''' </summary>
    Private FSecurity_RealTimePositionDF As String = "SELECT [Id], [UserId], [RealTimeDateTime], [Latitude], [Longitude], [CO] FROM [Security_RealTimePosition] WHERE {0}; DELETE FROM [Security_RealTimePosition] WHERE {0};"
    Private FSecurity_RealTimePositionT As String = "TRUNCATE TABLE [Security_RealTimePosition];"
    Private FSecurity_RealTimePositionU As String = "UPDATE [Security_RealTimePosition] SET [UserId] = @pUserId, [RealTimeDateTime] = @pRealTimeDateTime, [Latitude] = @pLatitude, [Longitude] = @pLongitude, [CO] = @pCO WHERE [Id] = @pkId; SELECT [Id], [UserId], [RealTimeDateTime], [Latitude], [Longitude], [CO] FROM [Security_RealTimePosition] WHERE [Id] = @pkId;"
    ''' <summary>
    ''' {0} is the WHERE predicate in both statements and {1} is a raw SET list. The SELECT comes
    ''' first, so the reader returns values from before the update.
    ''' </summary>
    Private FSecurity_RealTimePositionUF As String = "SELECT [Id], [UserId], [RealTimeDateTime], [Latitude], [Longitude], [CO] FROM [Security_RealTimePosition] WHERE {0}; UPDATE [Security_RealTimePosition] SET {1} WHERE {0};"

    ''' <summary>
    ''' Loads every row of the table into Rows. It sets Result to EMPTY when no rows come back,
    ''' SUCCESS when some do, and FAILED with the exception message if the query throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FSecurity_RealTimePositionSA
            ' Open is called before the Try block. A connection failure therefore raises to the
            ' caller instead of being turned into a FAILED result.
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_RealTimePositionSA
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command keeps parameters from whatever ran on it last. Clearing them
                ' prevents stale parameters from being sent with this parameterless query.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' Replaces Rows with the reader's rows. IsHasResult is True when at least one row was
            ' read.
            R.IsHasResult = AssignResult(Dr)
            ' On the own-connection path, CloseConnection means this Close also closes the
            ' connection.
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                R.Result = RESULTTYPE.EMPTY
            Else
                R.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        ' Both statements after the colon belong to the single-line If. They run only in
        ' connection-string mode, so a shared SqlTrans connection is left open.
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = R
        Return R
    End Function

    ''' <summary>
    ''' Loads the row whose Id equals pId, using a typed Int parameter. Result is EMPTY when no such
    ''' row exists.
    ''' </summary>
    Public Function GetDataByKey(ByVal pId As Int32) As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FSecurity_RealTimePositionSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_RealTimePositionSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pId", SqlDbType.Int).Value = pId
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int).Value = pId
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            R.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                R.Result = RESULTTYPE.EMPTY
            Else
                R.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = R
        Return R
    End Function
    ''' <summary>
    ''' Filter is inserted as written after WHERE. For example, "[UserId] = 'u1'" yields "... WHERE
    ''' [UserId] = 'u1';". Empty text leaves "WHERE ;", which the server rejects, and the result is
    ''' FAILED.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FSecurity_RealTimePositionSAF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_RealTimePositionSAF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            R.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                R.Result = RESULTTYPE.EMPTY
            Else
                R.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = R
        Return R
    End Function
    ''' <summary>
    ''' Argument order matters: Filter fills {0} and NumberOfRows fills {1}. For example, ("1=1",
    ''' 10) becomes "SELECT TOP 10 ... WHERE 1=1;".
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FSecurity_RealTimePositionSAFTOPN, Filter, NumberOfRows)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_RealTimePositionSAFTOPN, Filter, NumberOfRows)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            R.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                R.Result = RESULTTYPE.EMPTY
            Else
                R.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = R
        Return R
    End Function
    ''' <summary>
    ''' Each argument that is Nothing is sent as DBNull, so the column is stored as NULL. Result is
    ''' SUCCESS whenever no exception occurs, and Rows then holds the inserted row as read back by
    ''' SCOPE_IDENTITY.
    ''' </summary>
    Public Function Insert(ByVal pUserId As Object, ByVal pRealTimeDateTime As Object, ByVal pLatitude As Object, ByVal pLongitude As Object, ByVal pCO As Object) As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FSecurity_RealTimePositionI
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_RealTimePositionI
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' UserId, Latitude and Longitude are sent as VarChar, and the two date columns as
                ' DateTime. A value that cannot convert to DateTime makes the execute throw and
                ' the result FAILED.
                SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar).Value = IIf(pUserId Is Nothing, DBNull.Value, pUserId)
                SqlCmd.Parameters.Add("@pRealTimeDateTime", SqlDbType.DateTime).Value = IIf(pRealTimeDateTime Is Nothing, DBNull.Value, pRealTimeDateTime)
                SqlCmd.Parameters.Add("@pLatitude", SqlDbType.VarChar).Value = IIf(pLatitude Is Nothing, DBNull.Value, pLatitude)
                SqlCmd.Parameters.Add("@pLongitude", SqlDbType.VarChar).Value = IIf(pLongitude Is Nothing, DBNull.Value, pLongitude)
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar).Value = IIf(pUserId Is Nothing, DBNull.Value, pUserId)
                SqlTransObj.SqlCmd.Parameters.Add("@pRealTimeDateTime", SqlDbType.DateTime).Value = IIf(pRealTimeDateTime Is Nothing, DBNull.Value, pRealTimeDateTime)
                SqlTransObj.SqlCmd.Parameters.Add("@pLatitude", SqlDbType.VarChar).Value = IIf(pLatitude Is Nothing, DBNull.Value, pLatitude)
                SqlTransObj.SqlCmd.Parameters.Add("@pLongitude", SqlDbType.VarChar).Value = IIf(pLongitude Is Nothing, DBNull.Value, pLongitude)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            R.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' Not set to EMPTY even if nothing was read back. Check IsHasResult or Rows to confirm
            ' that the row came back.
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = R
        Return R
    End Function
    ''' <summary>
    ''' Deletes the row with Id pId. Rows receives that row as it was before deletion, so
    ''' IsHasResult shows whether anything matched. A missing Id still gives SUCCESS, with
    ''' IsHasResult False.
    ''' </summary>
    Public Function DeleteByKey(ByVal pId As Int32) As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FSecurity_RealTimePositionD
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_RealTimePositionD
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pId", SqlDbType.Int).Value = pId
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int).Value = pId
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            R.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = R
        Return R
    End Function
    ''' <summary>
    ''' Rows receives every row that matched Filter before the delete ran. An empty Rows with
    ''' SUCCESS means the filter matched nothing.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FSecurity_RealTimePositionDF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_RealTimePositionDF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            R.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = R
        Return R
    End Function
    ''' <summary>
    ''' TRUNCATE returns no rows. AssignResult therefore leaves Rows empty and IsHasResult False,
    ''' and Result is SUCCESS unless an exception occurs.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FSecurity_RealTimePositionT
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_RealTimePositionT
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            R.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = R
        Return R
    End Function
    ''' <summary>
    ''' pkId is stored before the query runs. A later Update targets pId even if this lookup fails
    ''' or finds nothing.
    ''' </summary>
    Public Function BeginUpdate(ByVal pId As Int32) As ExecutionResult
        pkId = pId
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FSecurity_RealTimePositionSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_RealTimePositionSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pId", SqlDbType.Int).Value = pId
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int).Value = pId
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' This method clears Rows and writes into a new UpdateRow rather than using
            ' AssignResult. Any edits made to an earlier UpdateRow are discarded.
            Rows.Clear()
            UpdateRow = New Security_RealTimePositionRow
            ' Stays EMPTY unless the loop reads a row. A missing key therefore gives EMPTY, with
            ' UpdateRow holding only default values.
            R.Result = RESULTTYPE.EMPTY
            ' Id is the table key, so at most one row is expected. If several rows arrived, the
            ' last one read would win.
            While Dr.Read
                ' A NULL Id is stored as 0. The other columns use IIf to turn DBNull into Nothing.
                If Dr.IsDBNull(0) Then UpdateRow.Id = 0 Else UpdateRow.Id = Dr(0)
                UpdateRow.UserId = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
                UpdateRow.RealTimeDateTime = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
                UpdateRow.Latitude = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
                UpdateRow.Longitude = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
                UpdateRow.CO = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
                R.Result = RESULTTYPE.SUCCESS
            End While
            Dr.Close()
            Dr = Nothing
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = R
        Return R
    End Function
    ''' <summary>
    ''' Writes UpdateRow back to the row whose Id is pkId. The caller must call BeginUpdate first,
    ''' because with pkId still 0 a fresh result is returned and LastExecutionResult is left
    ''' unchanged.
    ''' </summary>
    Public Function Update() As ExecutionResult
        If pkId = 0 Then Return New ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FSecurity_RealTimePositionU
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_RealTimePositionU
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' In connection-string mode this first runs GetDataByKey on its own connection. It
                ' refreshes Rows and LastExecutionResult, and both are then overwritten by this
                ' method's own result.
                GetDataByKey(pkId)
                ' @pkId is the parameter the UPDATE and SELECT text reference. Changing
                ' UpdateRow.Id therefore does not move the update to another row.
                SqlCmd.Parameters.Add("@pkId", SqlDbType.Int).Value = pkId
                SqlCmd.Parameters.Add("@ppkId", SqlDbType.Int).Value = UpdateRow.Id
                SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar).Value = IIf(UpdateRow.UserId Is Nothing, DBNull.Value, UpdateRow.UserId)
                SqlCmd.Parameters.Add("@pRealTimeDateTime", SqlDbType.DateTime).Value = IIf(UpdateRow.RealTimeDateTime Is Nothing, DBNull.Value, UpdateRow.RealTimeDateTime)
                SqlCmd.Parameters.Add("@pLatitude", SqlDbType.VarChar).Value = IIf(UpdateRow.Latitude Is Nothing, DBNull.Value, UpdateRow.Latitude)
                SqlCmd.Parameters.Add("@pLongitude", SqlDbType.VarChar).Value = IIf(UpdateRow.Longitude Is Nothing, DBNull.Value, UpdateRow.Longitude)
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkId", SqlDbType.Int).Value = pkId
                SqlTransObj.SqlCmd.Parameters.Add("@ppkId", SqlDbType.Int).Value = UpdateRow.Id
                SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar).Value = IIf(UpdateRow.UserId Is Nothing, DBNull.Value, UpdateRow.UserId)
                SqlTransObj.SqlCmd.Parameters.Add("@pRealTimeDateTime", SqlDbType.DateTime).Value = IIf(UpdateRow.RealTimeDateTime Is Nothing, DBNull.Value, UpdateRow.RealTimeDateTime)
                SqlTransObj.SqlCmd.Parameters.Add("@pLatitude", SqlDbType.VarChar).Value = IIf(UpdateRow.Latitude Is Nothing, DBNull.Value, UpdateRow.Latitude)
                SqlTransObj.SqlCmd.Parameters.Add("@pLongitude", SqlDbType.VarChar).Value = IIf(UpdateRow.Longitude Is Nothing, DBNull.Value, UpdateRow.Longitude)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' Rows receives the row as re-read after the UPDATE. IsHasResult is False when no row
            ' has Id pkId, even though Result is still SUCCESS.
            R.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = R
        Return R
    End Function
    ''' <summary>
    ''' SetValues goes in as the SET clause, for example "[Latitude] = '0', [Longitude] = '0'".
    ''' Filter selects the rows. Rows receives the matched rows as they were before the update.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim R As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FSecurity_RealTimePositionUF, Filter, SetValues)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_RealTimePositionUF, Filter, SetValues)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            R.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = R
        Return R
    End Function
    ''' <summary>
    ''' Sends every queued InsertRow to the table in one SqlBulkCopy. It does not read anything
    ''' back, so Rows is left unchanged.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim R As New ExecutionResult
        Try
            Dim TableTemp As New DataTable("Security_RealTimePosition")
            ' Columns are added without a type, which makes them String columns. SqlBulkCopy with
            ' no column mappings maps by position, so the order here must match the destination
            ' table's column order.
            TableTemp.Columns.Add("Id")
            TableTemp.Columns.Add("UserId")
            TableTemp.Columns.Add("RealTimeDateTime")
            TableTemp.Columns.Add("Latitude")
            TableTemp.Columns.Add("Longitude")
            TableTemp.Columns.Add("CO")
            For Each IR As Security_RealTimePositionRow In InsertRow
                ' Each row's RowArray becomes that row's values by position. Its elements must
                ' follow the same six-column order as above.
                TableTemp.Rows.Add(IR.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                Using SqlCon As New SqlConnection(ConnectionString)
                    SqlCon.Open()
                    ' Default options do not include KeepIdentity, so the server assigns the Id
                    ' values instead of using the ones in the Id column.
                    Using sb As New SqlBulkCopy(SqlCon)
                        sb.DestinationTableName = "Security_RealTimePosition"
                        sb.WriteToServer(TableTemp)
                    End Using
                    TableTemp.Dispose()
                    R.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' In transaction mode the copy is enlisted in the SqlTrans object's connection and
                ' transaction. It commits or rolls back with the rest of that transaction.
                Using sb As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    sb.DestinationTableName = "Security_RealTimePosition"
                    sb.WriteToServer(TableTemp)
                End Using
                TableTemp.Dispose()
                R.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only when the copy succeeded. After an exception the queue is kept, so the
            ' same rows can be retried or inspected.
            InsertRow.Clear()
        Catch ex As Exception
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = R
        Return R
    End Function

    ''' <summary>
    ''' Returns True when a row with Id pId exists. It runs GetDataByKey, so it also replaces Rows
    ''' and LastExecutionResult. Exceptions not handled inside GetDataByKey, such as a failed Open,
    ''' are rethrown to the caller.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pId As Int32) As Boolean
        Try
            If GetDataByKey(pId).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Shared by every SQL operation except BeginUpdate to refill Rows from the reader. It reads
    ''' the current result set only; each template contains at most one SELECT, whose columns sit at
    ''' ordinals 0 to 5.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read()
            Dim R As New Security_RealTimePositionRow
            ' A NULL Id becomes 0. The remaining columns become Nothing on DBNull through IIf,
            ' which evaluates both branches, so Dr(n) is read even for NULL values.
            If Dr.IsDBNull(0) Then R.Id = 0 Else R.Id = Dr(0)
            R.UserId = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            R.RealTimeDateTime = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
            R.Latitude = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            R.Longitude = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            R.CO = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
            Rows.Add(R)
        End While
        ' True when at least one row was read. Callers expose this as IsHasResult.
        If Rows.Count > 0 Then Return True Else Return False
    End Function
End Class
