Imports System.Data.SqlClient
''' <summary>
''' Maps the Security_AbsensiDriver table to in-memory Security_AbsensiDriverRow objects and runs
''' its select, insert, update, delete, truncate and bulk-copy statements. Each data method builds a
''' command, runs it through a reader and passes the reader to AssignResult, which refills the
''' shared Rows list; the method then stores its outcome in LastExecutionResult. Every method runs
''' in one of two modes, chosen by the constructor: its own short-lived connection from
''' ConnectionString, or the shared command of a SqlTrans object so several calls join one
''' transaction. Updates are two-step: BeginUpdate loads UpdateRow and remembers the key, the caller
''' edits UpdateRow, then Update writes it back. BulkInsert pushes whatever the caller has queued in
''' InsertRow.
''' </summary>
Public Class Security_AbsensiDriver
   ''' <summary>
   ''' Used only when the instance was built without a SqlTrans; each call opens and closes its own
   ''' connection from this string.
   ''' </summary>
   Public ConnectionString As String = ""
   ''' <summary>
   ''' Passed to ExecuteReader only in standalone mode; with the default CloseConnection, closing
   ''' the reader also closes the connection it runs on.
   ''' </summary>
   Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
   ''' <summary>
   ''' Overwritten at the end of every query, insert, update, delete, truncate and bulk-insert call,
   ''' so it reflects only the most recent of them, including one run internally through
   ''' IsKeyAvailable.
   ''' </summary>
   Public LastExecutionResult As New ExecutionResult()
   ''' <summary>
   ''' Pairs of raw column name and display name, rebuilt by PrepareNewColName and consumed by the
   ''' DataTable property.
   ''' </summary>
   Private SubColNameList As New List(Of SubsColName)
   ''' <summary>
   ''' Shortcut to the first row of the last result; it throws an ArgumentOutOfRangeException when
   ''' the last call returned no rows, so check RowCount or the result type first.
   ''' </summary>
   Public ReadOnly Property Row() As Security_AbsensiDriverRow
      Get
         Return Rows(0)
      End Get
   End Property
   Public ReadOnly Property RowCount() As Integer
      Get
         Return Rows.Count
      End Get
   End Property
   ''' <summary>
   ''' Cleared and refilled by AssignResult on each call; after a delete or filtered update it holds
   ''' the rows as they were before the change, and BeginUpdate leaves it empty.
   ''' </summary>
   Public Rows As New List(Of Security_AbsensiDriverRow)
   ''' <summary>
   ''' Filled by BeginUpdate and read field by field by Update; edits the caller makes here are what
   ''' Update writes, including a changed KodeAbsen.
   ''' </summary>
   Public UpdateRow As New Security_AbsensiDriverRow
   ''' <summary>
   ''' Queue of rows for BulkInsert; it is emptied only after a successful bulk copy, so on failure
   ''' the rows stay queued for another attempt.
   ''' </summary>
   Public InsertRow As New List(Of Security_AbsensiDriverRow)

   ''' <summary>
   ''' Builds a fresh table from the current Rows on every read, with column types matching the
   ''' database fields, then renames the columns to their display names through
   ''' Common.ReplaceColumnName.
   ''' </summary>
   Public ReadOnly Property Security_AbsensiDriverDataTable() As DataTable
      Get
         Dim DT As New DataTable("Security_AbsensiDriver")
         DT.Columns.Add("KodeAbsen", GetType(String))
         DT.Columns.Add("UserId", GetType(String))
         DT.Columns.Add("AbsenDate", GetType(DateTime))
         DT.Columns.Add("ImageFileName", GetType(String))
         DT.Columns.Add("Latitude", GetType(String))
         DT.Columns.Add("Longitude", GetType(String))
         DT.Columns.Add("Address", GetType(String))
         DT.Columns.Add("CB", GetType(String))
         DT.Columns.Add("CO", GetType(DateTime))
         For Each R As Security_AbsensiDriverRow In Rows
            ' Nine slots, indexes 0 to 8, in the same order as the columns added above;
            ' DataTable.Rows.Add places values by position, so both orders must change together.
            Dim Values(8) As Object
            Values(0) = R.KodeAbsen
            Values(1) = R.UserId
            Values(2) = R.AbsenDate
            Values(3) = R.ImageFileName
            Values(4) = R.Latitude
            Values(5) = R.Longitude
            Values(6) = R.Address
            Values(7) = R.CB
            Values(8) = R.CO
            DT.Rows.Add(Values)
         Next
         ' Rebuilt here so the rename list is always complete even if the caller never called
         ' PrepareNewColName.
         PrepareNewColName()
         Return Common.ReplaceColumnName(DT, SubColNameList)
      End Get
   End Property
   ''' <summary>
   ''' Clears the list before adding so repeated calls do not accumulate duplicate name pairs.
   ''' </summary>
   Public Sub PrepareNewColName()
      SubColNameList.Clear()
      SubColNameList.Add(New SubsColName("KodeAbsen", "Kode Absen"))
      SubColNameList.Add(New SubsColName("UserId", "User Id"))
      SubColNameList.Add(New SubsColName("AbsenDate", "Absen Date"))
      SubColNameList.Add(New SubsColName("ImageFileName", "Image File Name"))
      SubColNameList.Add(New SubsColName("Latitude", "Latitude"))
      SubColNameList.Add(New SubsColName("Longitude", "Longitude"))
      SubColNameList.Add(New SubsColName("Address", "Address"))
      SubColNameList.Add(New SubsColName("CB", "C B"))
      SubColNameList.Add(New SubsColName("CO", "C O"))
   End Sub
   ''' <summary>
   ''' When set, every method reuses its SqlCmd, SqlCon and SqlTrn instead of opening a connection,
   ''' so the caller owns commit, rollback and closing.
   ''' </summary>
   Private SqlTransObj As SqlTrans
   ''' <summary>
   ''' Original key captured by BeginUpdate; Update uses it as the WHERE value and then replaces it
   ''' with the new key, so a second Update still finds the row after KodeAbsen was changed.
   ''' </summary>
   Private pkKodeAbsen As String = Nothing
   Private FSecurity_AbsensiDriverSA As String = "SELECT [KodeAbsen], [UserId], [AbsenDate], [ImageFileName], [Latitude], [Longitude], [Address], [CB], [CO] FROM [Security_AbsensiDriver];"
   ''' <summary>
   ''' The {0} placeholder takes a raw SQL predicate supplied by the caller; no parameters are bound
   ''' for it.
   ''' </summary>
   Private FSecurity_AbsensiDriverSAF As String = "SELECT [KodeAbsen], [UserId], [AbsenDate], [ImageFileName], [Latitude], [Longitude], [Address], [CB], [CO] FROM [Security_AbsensiDriver] WHERE {0};"
   ''' <summary>
   ''' {0} is the predicate and {1} the row count, filled in by GetDataFilterTopN.
   ''' </summary>
   Private FSecurity_AbsensiDriverSAFTOPN As String = "SELECT TOP {1} [KodeAbsen], [UserId], [AbsenDate], [ImageFileName], [Latitude], [Longitude], [Address], [CB], [CO] FROM [Security_AbsensiDriver] WHERE {0};"
   Private FSecurity_AbsensiDriverSK As String = "SELECT [KodeAbsen], [UserId], [AbsenDate], [ImageFileName], [Latitude], [Longitude], [Address], [CB], [CO] FROM [Security_AbsensiDriver] WHERE [KodeAbsen] = @pKodeAbsen;"
   ''' <summary>
   ''' The trailing SELECT reads back the row just inserted, so the reader has one result set for
   ''' AssignResult and Rows ends up holding the stored row.
   ''' </summary>
   Private FSecurity_AbsensiDriverI As String = "INSERT INTO [Security_AbsensiDriver] ([KodeAbsen], [UserId], [AbsenDate], [ImageFileName], [Latitude], [Longitude], [Address], [CB], [CO]) VALUES (@pKodeAbsen, @pUserId, @pAbsenDate, @pImageFileName, @pLatitude, @pLongitude, @pAddress, @pCB, @pCO); SELECT [KodeAbsen], [UserId], [AbsenDate], [ImageFileName], [Latitude], [Longitude], [Address], [CB], [CO] FROM [Security_AbsensiDriver] WHERE [KodeAbsen] = @pKodeAbsen;"
   ''' <summary>
   ''' The SELECT runs before the DELETE so the reader returns the rows about to be removed;
   ''' AssignResult reads only that first result set.
   ''' </summary>
   Private FSecurity_AbsensiDriverD As String = "SELECT [KodeAbsen], [UserId], [AbsenDate], [ImageFileName], [Latitude], [Longitude], [Address], [CB], [CO] FROM [Security_AbsensiDriver] WHERE [KodeAbsen] = @pKodeAbsen; DELETE FROM [Security_AbsensiDriver] WHERE [KodeAbsen] = @pKodeAbsen;"
   ''' <summary>
   ''' The predicate {0} is inserted twice, once to read the matching rows and once to delete them,
   ''' so both statements see the same condition.
   ''' </summary>
   Private FSecurity_AbsensiDriverDF As String = "SELECT [KodeAbsen], [UserId], [AbsenDate], [ImageFileName], [Latitude], [Longitude], [Address], [CB], [CO] FROM [Security_AbsensiDriver] WHERE {0}; DELETE FROM [Security_AbsensiDriver] WHERE {0};"
   Private FSecurity_AbsensiDriverT As String = "TRUNCATE TABLE [Security_AbsensiDriver];"
   Private FSecurity_AbsensiDriverU As String = "UPDATE [Security_AbsensiDriver] SET [KodeAbsen] = @ppkKodeAbsen, [UserId] = @pUserId, [AbsenDate] = @pAbsenDate, [ImageFileName] = @pImageFileName, [Latitude] = @pLatitude, [Longitude] = @pLongitude, [Address] = @pAddress, [CB] = @pCB, [CO] = @pCO WHERE [KodeAbsen] = @pkKodeAbsen; SELECT [KodeAbsen], [UserId], [AbsenDate], [ImageFileName], [Latitude], [Longitude], [Address], [CB], [CO] FROM [Security_AbsensiDriver] WHERE [KodeAbsen] = @ppkKodeAbsen;"
   ''' <summary>
   ''' {1} is a raw SET clause such as "[Address] = 'X'"; the SELECT comes first, so the rows
   ''' returned carry their values from before the update.
   ''' </summary>
   Private FSecurity_AbsensiDriverUF As String = "SELECT [KodeAbsen], [UserId], [AbsenDate], [ImageFileName], [Latitude], [Longitude], [Address], [CB], [CO] FROM [Security_AbsensiDriver] WHERE {0}; UPDATE [Security_AbsensiDriver] SET {1} WHERE {0};"
   ''' <summary>
   ''' Standalone mode: each call opens and disposes its own connection.
   ''' </summary>
   Public Sub New(pConnectionString As String)
      ConnectionString = pConnectionString
   End Sub
   ''' <summary>
   ''' Transaction mode: only the reference is stored; this class never commits, rolls back or
   ''' closes it.
   ''' </summary>
   Public Sub New(ByRef pSqlTransaction As SqlTrans)
      SqlTransObj = pSqlTransaction
   End Sub
   ''' <summary>
   ''' Reads the whole table into Rows; the result is EMPTY when no rows came back and SUCCESS
   ''' otherwise, and IsHasResult mirrors that.
   ''' </summary>
   Public Function GetData() As ExecutionResult
      Dim R As New ExecutionResult()
      Dim Cmd As SqlCommand = Nothing
      Dim Dr As SqlDataReader = Nothing
      ' In transaction mode the shared command is reconfigured in place, so whatever text and
      ' parameters an earlier call left on it are replaced here.
      If SqlTransObj Is Nothing Then
         Cmd = New SqlCommand()
         Cmd.Connection = New SqlConnection(ConnectionString)
         Cmd.CommandType = CommandType.Text
         Cmd.CommandTimeout = Common.CommandTimeout
         Cmd.CommandText = FSecurity_AbsensiDriverSA
         ' Opening happens before the Try, so a connection failure reaches the caller as an
         ' exception instead of a FAILED result.
         Cmd.Connection.Open()
      Else
         SqlTransObj.SqlCmd.CommandType = CommandType.Text
         SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
         SqlTransObj.SqlCmd.CommandText = FSecurity_AbsensiDriverSA
      End If
      Try
         If SqlTransObj Is Nothing Then
            ' Transaction mode below calls ExecuteReader with no behaviour so the shared
            ' connection stays open for later statements.
            Dr = Cmd.ExecuteReader(CommandBehaviour)
         Else
            ' Parameters left by a previous call on the shared command are removed; a leftover
            ' parameter with a name the new text does not use would still be sent.
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
         End If
         ' Replaces Rows with the rows read and returns whether any were found.
         R.IsHasResult = AssignResult(Dr)
         Dr.Close()
         Dr = Nothing
         ' EMPTY is distinct from FAILED: the query ran but matched nothing.
         If Rows.Count = 0 Then
            R.Result = RESULTTYPE.EMPTY
         Else
            R.Result = RESULTTYPE.SUCCESS
         End If
      Catch Ex As Exception
         ' The reader is closed before reporting, because an open reader blocks further commands
         ' on the same shared connection.
         If Dr IsNot Nothing Then Dr.Close()
         R.MessageException = Ex.Message
         R.Result = RESULTTYPE.FAILED
      End Try
      ' Only the standalone command is closed and disposed; the transactional command and
      ' connection belong to the SqlTrans owner.
      If SqlTransObj Is Nothing Then
         Cmd.Connection.Close()
         Cmd.Dispose()
      End If
      ' Recorded even on failure, so callers can inspect MessageException later.
      LastExecutionResult = R
      Return R
   End Function
   ''' <summary>
   ''' Looks up a single row by KodeAbsen with a bound VarChar parameter; Rows ends with zero or one
   ''' entries and the result is EMPTY or SUCCESS accordingly.
   ''' </summary>
   Public Function GetDataByKey(pKodeAbsen As String) As ExecutionResult
      Dim R As New ExecutionResult()
      Dim Cmd As SqlCommand = Nothing
      Dim Dr As SqlDataReader = Nothing
      If SqlTransObj Is Nothing Then
         Cmd = New SqlCommand()
         Cmd.Connection = New SqlConnection(ConnectionString)
         Cmd.CommandType = CommandType.Text
         Cmd.CommandTimeout = Common.CommandTimeout
         Cmd.CommandText = FSecurity_AbsensiDriverSK
         Cmd.Connection.Open()
      Else
         SqlTransObj.SqlCmd.CommandType = CommandType.Text
         SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
         SqlTransObj.SqlCmd.CommandText = FSecurity_AbsensiDriverSK
      End If
      Try
         If SqlTransObj Is Nothing Then
            ' The key is sent as a parameter, not spliced into the text, so any characters in it
            ' are passed as data.
            Cmd.Parameters.Add("@pKodeAbsen", SqlDbType.VarChar)
            Cmd.Parameters(0).Value = pKodeAbsen
            Dr = Cmd.ExecuteReader(CommandBehaviour)
         Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            SqlTransObj.SqlCmd.Parameters.Add("@pKodeAbsen", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(0).Value = pKodeAbsen
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
         End If
         R.IsHasResult = AssignResult(Dr)
         Dr.Close()
         Dr = Nothing
         If Rows.Count = 0 Then
            R.Result = RESULTTYPE.EMPTY
         Else
            R.Result = RESULTTYPE.SUCCESS
         End If
      Catch Ex As Exception
         If Dr IsNot Nothing Then Dr.Close()
         R.MessageException = Ex.Message
         R.Result = RESULTTYPE.FAILED
      End Try
      If SqlTransObj Is Nothing Then
         Cmd.Connection.Close()
         Cmd.Dispose()
      End If
      LastExecutionResult = R
      Return R
   End Function
   ''' <summary>
   ''' Runs a SELECT with the caller's predicate; Filter must be valid T-SQL for a WHERE clause, and
   ''' an empty or malformed one makes the server reject the statement, giving a FAILED result.
   ''' </summary>
   Public Function GetDataFilter(Filter As String) As ExecutionResult
      Dim R As New ExecutionResult()
      Dim Cmd As SqlCommand = Nothing
      Dim Dr As SqlDataReader = Nothing
      If SqlTransObj Is Nothing Then
         Cmd = New SqlCommand()
         Cmd.Connection = New SqlConnection(ConnectionString)
         Cmd.CommandType = CommandType.Text
         Cmd.CommandTimeout = Common.CommandTimeout
         ' Filter is placed verbatim where {0} stands.
         Cmd.CommandText = String.Format(FSecurity_AbsensiDriverSAF, Filter)
         Cmd.Connection.Open()
      Else
         SqlTransObj.SqlCmd.CommandType = CommandType.Text
         SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
         SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_AbsensiDriverSAF, Filter)
      End If
      Try
         If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
         Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
         End If
         R.IsHasResult = AssignResult(Dr)
         Dr.Close()
         Dr = Nothing
         If Rows.Count = 0 Then
            R.Result = RESULTTYPE.EMPTY
         Else
            R.Result = RESULTTYPE.SUCCESS
         End If
      Catch Ex As Exception
         If Dr IsNot Nothing Then Dr.Close()
         R.MessageException = Ex.Message
         R.Result = RESULTTYPE.FAILED
      End Try
      If SqlTransObj Is Nothing Then
         Cmd.Connection.Close()
         Cmd.Dispose()
      End If
      LastExecutionResult = R
      Return R
   End Function
   ''' <summary>
   ''' Like GetDataFilter but caps the number of rows returned; no ORDER BY is added, so which rows
   ''' make the cut is up to the server.
   ''' </summary>
   Public Function GetDataFilterTopN(Filter As String, NumberOfRows As Integer) As ExecutionResult
      Dim R As New ExecutionResult()
      Dim Cmd As SqlCommand = Nothing
      Dim Dr As SqlDataReader = Nothing
      If SqlTransObj Is Nothing Then
         Cmd = New SqlCommand()
         Cmd.Connection = New SqlConnection(ConnectionString)
         Cmd.CommandType = CommandType.Text
         Cmd.CommandTimeout = Common.CommandTimeout
         ' For example Filter "[UserId] = 'A'" with NumberOfRows 5 yields "SELECT TOP 5 ... WHERE
         ' [UserId] = 'A';".
         Cmd.CommandText = String.Format(FSecurity_AbsensiDriverSAFTOPN, Filter, NumberOfRows)
         Cmd.Connection.Open()
      Else
         SqlTransObj.SqlCmd.CommandType = CommandType.Text
         SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
         SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_AbsensiDriverSAFTOPN, Filter, NumberOfRows)
      End If
      Try
         If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
         Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
         End If
         R.IsHasResult = AssignResult(Dr)
         Dr.Close()
         Dr = Nothing
         If Rows.Count = 0 Then
            R.Result = RESULTTYPE.EMPTY
         Else
            R.Result = RESULTTYPE.SUCCESS
         End If
      Catch Ex As Exception
         If Dr IsNot Nothing Then Dr.Close()
         R.MessageException = Ex.Message
         R.Result = RESULTTYPE.FAILED
      End Try
      If SqlTransObj Is Nothing Then
         Cmd.Connection.Close()
         Cmd.Dispose()
      End If
      LastExecutionResult = R
      Return R
   End Function
   ''' <summary>
   ''' Inserts one row from nine loosely typed values and reads it back into Rows; the result is
   ''' SUCCESS whenever no exception occurs, and a duplicate key or type mismatch from the server
   ''' becomes FAILED with the server message.
   ''' </summary>
   Public Function Insert(pKodeAbsen As Object, pUserId As Object, pAbsenDate As Object, pImageFileName As Object, pLatitude As Object, pLongitude As Object, pAddress As Object, pCB As Object, pCO As Object) As ExecutionResult
      Dim R As New ExecutionResult()
      Dim Cmd As SqlCommand = Nothing
      Dim Dr As SqlDataReader = Nothing
      If SqlTransObj Is Nothing Then
         Cmd = New SqlCommand()
         Cmd.Connection = New SqlConnection(ConnectionString)
         Cmd.CommandType = CommandType.Text
         Cmd.CommandTimeout = Common.CommandTimeout
         Cmd.CommandText = FSecurity_AbsensiDriverI
         Cmd.Connection.Open()
      Else
         SqlTransObj.SqlCmd.CommandType = CommandType.Text
         SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
         SqlTransObj.SqlCmd.CommandText = FSecurity_AbsensiDriverI
      End If
      Try
         If SqlTransObj Is Nothing Then
            Cmd.Parameters.Add("@pKodeAbsen", SqlDbType.VarChar)
            ' A Nothing argument is sent as DBNull so the column stores NULL; any other value is
            ' passed through and converted by the parameter type.
            Cmd.Parameters(0).Value = IIf(pKodeAbsen Is Nothing, DBNull.Value, pKodeAbsen)
            Cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
            Cmd.Parameters(1).Value = IIf(pUserId Is Nothing, DBNull.Value, pUserId)
            Cmd.Parameters.Add("@pAbsenDate", SqlDbType.DateTime)
            Cmd.Parameters(2).Value = IIf(pAbsenDate Is Nothing, DBNull.Value, pAbsenDate)
            Cmd.Parameters.Add("@pImageFileName", SqlDbType.VarChar)
            Cmd.Parameters(3).Value = IIf(pImageFileName Is Nothing, DBNull.Value, pImageFileName)
            Cmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
            Cmd.Parameters(4).Value = IIf(pLatitude Is Nothing, DBNull.Value, pLatitude)
            Cmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
            Cmd.Parameters(5).Value = IIf(pLongitude Is Nothing, DBNull.Value, pLongitude)
            Cmd.Parameters.Add("@pAddress", SqlDbType.VarChar)
            Cmd.Parameters(6).Value = IIf(pAddress Is Nothing, DBNull.Value, pAddress)
            Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
            Cmd.Parameters(7).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
            Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
            Cmd.Parameters(8).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
            Dr = Cmd.ExecuteReader(CommandBehaviour)
         Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            SqlTransObj.SqlCmd.Parameters.Add("@pKodeAbsen", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeAbsen Is Nothing, DBNull.Value, pKodeAbsen)
            SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pUserId Is Nothing, DBNull.Value, pUserId)
            SqlTransObj.SqlCmd.Parameters.Add("@pAbsenDate", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pAbsenDate Is Nothing, DBNull.Value, pAbsenDate)
            SqlTransObj.SqlCmd.Parameters.Add("@pImageFileName", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pImageFileName Is Nothing, DBNull.Value, pImageFileName)
            SqlTransObj.SqlCmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pLatitude Is Nothing, DBNull.Value, pLatitude)
            SqlTransObj.SqlCmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pLongitude Is Nothing, DBNull.Value, pLongitude)
            SqlTransObj.SqlCmd.Parameters.Add("@pAddress", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pAddress Is Nothing, DBNull.Value, pAddress)
            SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
            SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
         End If
         ' Rows and IsHasResult come from the trailing SELECT in the insert text, reflecting what
         ' the database actually stored.
         R.IsHasResult = AssignResult(Dr)
         Dr.Close()
         Dr = Nothing
         R.Result = RESULTTYPE.SUCCESS
      Catch Ex As Exception
         If Dr IsNot Nothing Then Dr.Close()
         R.MessageException = Ex.Message
         R.Result = RESULTTYPE.FAILED
      End Try
      If SqlTransObj Is Nothing Then
         Cmd.Connection.Close()
         Cmd.Dispose()
      End If
      LastExecutionResult = R
      Return R
   End Function
   ''' <summary>
   ''' Deletes the row with the given key; IsHasResult tells whether a row existed, while Result
   ''' stays SUCCESS even when nothing matched.
   ''' </summary>
   Public Function DeleteByKey(pKodeAbsen As String) As ExecutionResult
      Dim R As New ExecutionResult()
      Dim Cmd As SqlCommand = Nothing
      Dim Dr As SqlDataReader = Nothing
      If SqlTransObj Is Nothing Then
         Cmd = New SqlCommand()
         Cmd.Connection = New SqlConnection(ConnectionString)
         Cmd.CommandType = CommandType.Text
         Cmd.CommandTimeout = Common.CommandTimeout
         Cmd.CommandText = FSecurity_AbsensiDriverD
         Cmd.Connection.Open()
      Else
         SqlTransObj.SqlCmd.CommandType = CommandType.Text
         SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
         SqlTransObj.SqlCmd.CommandText = FSecurity_AbsensiDriverD
      End If
      Try
         If SqlTransObj Is Nothing Then
            Cmd.Parameters.Add("@pKodeAbsen", SqlDbType.VarChar)
            Cmd.Parameters(0).Value = pKodeAbsen
            Dr = Cmd.ExecuteReader(CommandBehaviour)
         Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            SqlTransObj.SqlCmd.Parameters.Add("@pKodeAbsen", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(0).Value = pKodeAbsen
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
         End If
         ' Rows now holds the deleted rows, read by the SELECT that runs first in the batch.
         R.IsHasResult = AssignResult(Dr)
         Dr.Close()
         Dr = Nothing
         R.Result = RESULTTYPE.SUCCESS
      Catch Ex As Exception
         If Dr IsNot Nothing Then Dr.Close()
         R.MessageException = Ex.Message
         R.Result = RESULTTYPE.FAILED
      End Try
      If SqlTransObj Is Nothing Then
         Cmd.Connection.Close()
         Cmd.Dispose()
      End If
      LastExecutionResult = R
      Return R
   End Function
   ''' <summary>
   ''' Deletes every row matching the raw predicate; Rows receives copies of the matched rows taken
   ''' just before removal.
   ''' </summary>
   Public Function DeleteFilter(Filter As String) As ExecutionResult
      Dim R As New ExecutionResult()
      Dim Cmd As SqlCommand = Nothing
      Dim Dr As SqlDataReader = Nothing
      If SqlTransObj Is Nothing Then
         Cmd = New SqlCommand()
         Cmd.Connection = New SqlConnection(ConnectionString)
         Cmd.CommandType = CommandType.Text
         Cmd.CommandTimeout = Common.CommandTimeout
         ' Both {0} slots take the same Filter text, so reading and deleting use one condition.
         Cmd.CommandText = String.Format(FSecurity_AbsensiDriverDF, Filter)
         Cmd.Connection.Open()
      Else
         SqlTransObj.SqlCmd.CommandType = CommandType.Text
         SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
         SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_AbsensiDriverDF, Filter)
      End If
      Try
         If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
         Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
         End If
         R.IsHasResult = AssignResult(Dr)
         Dr.Close()
         Dr = Nothing
         R.Result = RESULTTYPE.SUCCESS
      Catch Ex As Exception
         If Dr IsNot Nothing Then Dr.Close()
         R.MessageException = Ex.Message
         R.Result = RESULTTYPE.FAILED
      End Try
      If SqlTransObj Is Nothing Then
         Cmd.Connection.Close()
         Cmd.Dispose()
      End If
      LastExecutionResult = R
      Return R
   End Function
   ''' <summary>
   ''' Empties the table with TRUNCATE; the statement returns no result set, so AssignResult reads
   ''' nothing, leaving Rows empty and IsHasResult False.
   ''' </summary>
   Public Function Truncate() As ExecutionResult
      Dim R As New ExecutionResult()
      Dim Cmd As SqlCommand = Nothing
      Dim Dr As SqlDataReader = Nothing
      If SqlTransObj Is Nothing Then
         Cmd = New SqlCommand()
         Cmd.Connection = New SqlConnection(ConnectionString)
         Cmd.CommandType = CommandType.Text
         Cmd.CommandTimeout = Common.CommandTimeout
         Cmd.CommandText = FSecurity_AbsensiDriverT
         Cmd.Connection.Open()
      Else
         SqlTransObj.SqlCmd.CommandType = CommandType.Text
         SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
         SqlTransObj.SqlCmd.CommandText = FSecurity_AbsensiDriverT
      End If
      Try
         If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
         Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
         End If
         ' Called only so Rows is cleared consistently with the other operations.
         R.IsHasResult = AssignResult(Dr)
         Dr.Close()
         Dr = Nothing
         R.Result = RESULTTYPE.SUCCESS
      Catch Ex As Exception
         If Dr IsNot Nothing Then Dr.Close()
         R.MessageException = Ex.Message
         R.Result = RESULTTYPE.FAILED
      End Try
      If SqlTransObj Is Nothing Then
         Cmd.Connection.Close()
         Cmd.Dispose()
      End If
      LastExecutionResult = R
      Return R
   End Function
   ''' <summary>
   ''' First half of the update cycle: stores the key and loads the current row into UpdateRow for
   ''' the caller to edit before calling Update.
   ''' </summary>
   Public Function BeginUpdate(pKodeAbsen As String) As ExecutionResult
      ' Stored before the query runs, so the key is remembered even when the lookup fails or finds
      ' nothing.
      pkKodeAbsen = pKodeAbsen
      Dim R As New ExecutionResult()
      Dim Cmd As SqlCommand = Nothing
      Dim Dr As SqlDataReader = Nothing
      If SqlTransObj Is Nothing Then
         Cmd = New SqlCommand()
         Cmd.Connection = New SqlConnection(ConnectionString)
         Cmd.CommandType = CommandType.Text
         Cmd.CommandTimeout = Common.CommandTimeout
         Cmd.CommandText = FSecurity_AbsensiDriverSK
         Cmd.Connection.Open()
      Else
         SqlTransObj.SqlCmd.CommandType = CommandType.Text
         SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
         SqlTransObj.SqlCmd.CommandText = FSecurity_AbsensiDriverSK
      End If
      Try
         If SqlTransObj Is Nothing Then
            Cmd.Parameters.Add("@pKodeAbsen", SqlDbType.VarChar)
            Cmd.Parameters(0).Value = pKodeAbsen
            Dr = Cmd.ExecuteReader(CommandBehaviour)
         Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            SqlTransObj.SqlCmd.Parameters.Add("@pKodeAbsen", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(0).Value = pKodeAbsen
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
         End If
         ' Rows is emptied and not refilled here; the loaded data goes only into UpdateRow.
         Rows.Clear()
         UpdateRow = New Security_AbsensiDriverRow
         R.Result = RESULTTYPE.EMPTY
         ' A key lookup yields at most one row, so the loop body runs once on a match and not at
         ' all otherwise, leaving EMPTY set above.
         Do While Dr.Read()
            UpdateRow.KodeAbsen = Dr(0)
            UpdateRow.UserId = Dr(1)
            UpdateRow.AbsenDate = Dr(2)
            UpdateRow.ImageFileName = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            UpdateRow.Latitude = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            UpdateRow.Longitude = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
            UpdateRow.Address = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
            UpdateRow.CB = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            UpdateRow.CO = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            ' IsHasResult is not set on this path; callers should check Result for EMPTY or
            ' SUCCESS.
            R.Result = RESULTTYPE.SUCCESS
         Loop
         Dr.Close()
         Dr = Nothing
      Catch Ex As Exception
         If Dr IsNot Nothing Then Dr.Close()
         R.MessageException = Ex.Message
         R.Result = RESULTTYPE.FAILED
      End Try
      If SqlTransObj Is Nothing Then
         Cmd.Connection.Close()
         Cmd.Dispose()
      End If
      LastExecutionResult = R
      Return R
   End Function
   Public Function Update() As ExecutionResult
      ' With no key stored by BeginUpdate, nothing is sent to the database and a new, unfilled
      ' ExecutionResult is returned; LastExecutionResult is left unchanged.
      If pkKodeAbsen = Nothing Then
         Return New ExecutionResult()
      End If
      Dim R As New ExecutionResult()
      Dim Cmd As SqlCommand = Nothing
      Dim Dr As SqlDataReader = Nothing
      If SqlTransObj Is Nothing Then
         Cmd = New SqlCommand()
         Cmd.Connection = New SqlConnection(ConnectionString)
         Cmd.CommandType = CommandType.Text
         Cmd.CommandTimeout = Common.CommandTimeout
         Cmd.CommandText = FSecurity_AbsensiDriverU
         Cmd.Connection.Open()
      Else
         SqlTransObj.SqlCmd.CommandType = CommandType.Text
         SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
         SqlTransObj.SqlCmd.CommandText = FSecurity_AbsensiDriverU
      End If
      Try
         If SqlTransObj Is Nothing Then
            GetDataByKey(pkKodeAbsen)
            ' Parameter 0 is the original key for the WHERE clause and parameter 1 the key from
            ' UpdateRow written into the row, so renaming a key works in one statement.
            Cmd.Parameters.Add("@pkKodeAbsen", SqlDbType.VarChar)
            Cmd.Parameters(0).Value = pkKodeAbsen
            Cmd.Parameters.Add("@ppkKodeAbsen", SqlDbType.VarChar)
            Cmd.Parameters(1).Value = UpdateRow.KodeAbsen
            Cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
            Cmd.Parameters(2).Value = UpdateRow.UserId
            Cmd.Parameters.Add("@pAbsenDate", SqlDbType.DateTime)
            Cmd.Parameters(3).Value = UpdateRow.AbsenDate
            Cmd.Parameters.Add("@pImageFileName", SqlDbType.VarChar)
            Cmd.Parameters(4).Value = IIf(UpdateRow.ImageFileName Is Nothing, DBNull.Value, UpdateRow.ImageFileName)
            Cmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
            Cmd.Parameters(5).Value = IIf(UpdateRow.Latitude Is Nothing, DBNull.Value, UpdateRow.Latitude)
            Cmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
            Cmd.Parameters(6).Value = IIf(UpdateRow.Longitude Is Nothing, DBNull.Value, UpdateRow.Longitude)
            Cmd.Parameters.Add("@pAddress", SqlDbType.VarChar)
            Cmd.Parameters(7).Value = IIf(UpdateRow.Address Is Nothing, DBNull.Value, UpdateRow.Address)
            Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
            Cmd.Parameters(8).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
            Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
            Cmd.Parameters(9).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
            Dr = Cmd.ExecuteReader(CommandBehaviour)
         Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            SqlTransObj.SqlCmd.Parameters.Add("@pkKodeAbsen", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeAbsen
            SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeAbsen", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeAbsen
            SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.UserId
            SqlTransObj.SqlCmd.Parameters.Add("@pAbsenDate", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.AbsenDate
            SqlTransObj.SqlCmd.Parameters.Add("@pImageFileName", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.ImageFileName Is Nothing, DBNull.Value, UpdateRow.ImageFileName)
            SqlTransObj.SqlCmd.Parameters.Add("@pLatitude", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.Latitude Is Nothing, DBNull.Value, UpdateRow.Latitude)
            SqlTransObj.SqlCmd.Parameters.Add("@pLongitude", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.Longitude Is Nothing, DBNull.Value, UpdateRow.Longitude)
            SqlTransObj.SqlCmd.Parameters.Add("@pAddress", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.Address Is Nothing, DBNull.Value, UpdateRow.Address)
            SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
            SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
         End If
         R.IsHasResult = AssignResult(Dr)
         Dr.Close()
         Dr = Nothing
         ' Example: after BeginUpdate("A1") and setting UpdateRow.KodeAbsen to "A2", the statement
         ' updates the row found by "A1", reads back "A2", and the stored key becomes "A2" for any
         ' later Update.
         pkKodeAbsen = UpdateRow.KodeAbsen
         R.Result = RESULTTYPE.SUCCESS
      Catch Ex As Exception
         If Dr IsNot Nothing Then Dr.Close()
         R.MessageException = Ex.Message
         R.Result = RESULTTYPE.FAILED
      End Try
      If SqlTransObj Is Nothing Then
         Cmd.Connection.Close()
         Cmd.Dispose()
      End If
      LastExecutionResult = R
      Return R
   End Function
   ''' <summary>
   ''' Runs a set-based update from two raw SQL fragments; Rows receives the matching rows as they
   ''' were before the change, and Result is SUCCESS whenever the batch runs without error.
   ''' </summary>
   Public Function UpdateFilter(Filter As String, SetValues As String) As ExecutionResult
      Dim R As New ExecutionResult()
      Dim Cmd As SqlCommand = Nothing
      Dim Dr As SqlDataReader = Nothing
      If SqlTransObj Is Nothing Then
         Cmd = New SqlCommand()
         Cmd.Connection = New SqlConnection(ConnectionString)
         Cmd.CommandType = CommandType.Text
         Cmd.CommandTimeout = Common.CommandTimeout
         ' Filter fills {0} in both the SELECT and the UPDATE, and SetValues fills {1} after SET.
         Cmd.CommandText = String.Format(FSecurity_AbsensiDriverUF, Filter, SetValues)
         Cmd.Connection.Open()
      Else
         SqlTransObj.SqlCmd.CommandType = CommandType.Text
         SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
         SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_AbsensiDriverUF, Filter, SetValues)
      End If
      Try
         If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
         Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
         End If
         R.IsHasResult = AssignResult(Dr)
         Dr.Close()
         Dr = Nothing
         R.Result = RESULTTYPE.SUCCESS
      Catch Ex As Exception
         If Dr IsNot Nothing Then Dr.Close()
         R.MessageException = Ex.Message
         R.Result = RESULTTYPE.FAILED
      End Try
      If SqlTransObj Is Nothing Then
         Cmd.Connection.Close()
         Cmd.Dispose()
      End If
      LastExecutionResult = R
      Return R
   End Function
   ''' <summary>
   ''' Copies every queued InsertRow entry to the table with SqlBulkCopy in one operation; Rows is
   ''' not touched.
   ''' </summary>
   Public Function BulkInsert() As ExecutionResult
      Dim R As New ExecutionResult()
      Try
         Dim DT As New DataTable("Security_AbsensiDriver")
         ' Columns are added untyped and the bulk copy has no explicit mappings, so values are
         ' matched to destination columns by position; this order must follow the table's column
         ' order and RowArray's element order.
         DT.Columns.Add("KodeAbsen")
         DT.Columns.Add("UserId")
         DT.Columns.Add("AbsenDate")
         DT.Columns.Add("ImageFileName")
         DT.Columns.Add("Latitude")
         DT.Columns.Add("Longitude")
         DT.Columns.Add("Address")
         DT.Columns.Add("CB")
         DT.Columns.Add("CO")
         For Each Row As Security_AbsensiDriverRow In InsertRow
            ' RowArray must supply one value per column above, in the same order.
            DT.Rows.Add(Row.RowArray)
         Next
         If SqlTransObj Is Nothing Then
            Using SqlCon As New SqlConnection(ConnectionString)
               SqlCon.Open()
               Using bulkSqlCon As New SqlBulkCopy(SqlCon)
                  bulkSqlCon.DestinationTableName = "Security_AbsensiDriver"
                  bulkSqlCon.WriteToServer(DT)
               End Using
               DT.Dispose()
               R.Result = RESULTTYPE.SUCCESS
            End Using
         Else
            ' In transaction mode the copy enlists in the caller's transaction, so a later
            ' rollback also removes the copied rows.
            Using bulkSqlCon As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
               bulkSqlCon.DestinationTableName = "Security_AbsensiDriver"
               bulkSqlCon.WriteToServer(DT)
            End Using
            DT.Dispose()
            R.Result = RESULTTYPE.SUCCESS
         End If
         ' Reached only when the copy succeeded; a failure jumps to the Catch and keeps the queued
         ' rows.
         InsertRow.Clear()
      Catch Ex As Exception
         R.MessageException = Ex.Message
         R.Result = RESULTTYPE.FAILED
      End Try
      LastExecutionResult = R
      Return R
   End Function
   ''' <summary>
   ''' Returns True when a row with the given key already exists; as a side effect it replaces Rows
   ''' and LastExecutionResult with the lookup's outcome.
   ''' </summary>
   Public Function IsKeyAvailable(pKodeAbsen As String) As Boolean
      Try
         If GetDataByKey(pKodeAbsen).IsHasResult = True Then
            Return True
         Else
            Return False
         End If
      Catch Ex As Exception
         Throw
      End Try
   End Function
   ''' <summary>
   ''' Shared reader-to-object step used by most operations; it reads only the reader's current
   ''' result set and returns True when at least one row was added.
   ''' </summary>
   Public Function AssignResult(Dr As SqlDataReader) As Boolean
      Rows.Clear()
      Do While Dr.Read()
         Dim R As New Security_AbsensiDriverRow()
         ' Columns are read by position, matching the order of the SELECT lists above; the first
         ' three are copied without a DBNull check.
         R.KodeAbsen = Dr(0)
         R.UserId = Dr(1)
         R.AbsenDate = Dr(2)
         ' Columns 3 to 8 turn database NULL into Nothing so the row fields hold no DBNull values.
         R.ImageFileName = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
         R.Latitude = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
         R.Longitude = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
         R.Address = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
         R.CB = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
         R.CO = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
         Rows.Add(R)
      Loop
      ' Rows was cleared at the start, so this count covers only the rows from this reader.
      If Rows.Count > 0 Then
         Return True
      Else
         Return False
      End If
   End Function
End Class
