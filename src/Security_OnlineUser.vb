Imports System.Data.SqlClient

#Region " Lookup Class "
''' <summary>
''' Data access for the [Security_OnlineUser] table. Each method that runs SQL works in one of two
''' modes, chosen by the constructor. With a connection string, it opens, uses and closes its own
''' SqlConnection on every call. With a SqlTrans object, it reuses that object's SqlCmd (and its
''' SqlCon and SqlTrn for bulk copy) and leaves opening, committing and closing to the owner. Query
''' results land in Rows, or in UpdateRow for BeginUpdate. A method that returns normally also
''' copies its ExecutionResult into LastExecutionResult.
''' </summary>
Public Class Security_OnlineUser

#Region " Attributes & Constructors & Query Scripts "

    ''' <summary>
    ''' Used only when no SqlTrans was supplied; the transaction constructor leaves it at its
    ''' initial value.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Applied only to readers on the self-managed path. CloseConnection closes the connection
    ''' together with the reader, so the later Cmd.Connection.Close() calls just repeat an already
    ''' finished close. The shared path calls ExecuteReader without a behaviour, so the
    ''' transaction's connection stays open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of each SQL-running method, so it reflects only the most recent call,
    ''' including calls made indirectly (Update and IsKeyAvailable both go through GetDataByKey).
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Holds the result set of the latest query. AssignResult clears it before filling it, so every
    ''' query replaces the list rather than appending to it.
    ''' </summary>
    Public Rows As New List(Of Security_OnlineUserRow)
    ''' <summary>
    ''' Working copy for the read-modify-write cycle. BeginUpdate loads it, the caller edits its
    ''' fields, and Update writes every field back.
    ''' </summary>
    Public UpdateRow As New Security_OnlineUserRow
    ''' <summary>
    ''' Staging list for BulkInsert. Callers add rows here, and BulkInsert empties it only after a
    ''' successful copy.
    ''' </summary>
    Public InsertRow As New List(Of Security_OnlineUserRow)
    ''' <summary>
    ''' Pairs of database column name and display header, rebuilt by PrepareNewColName each time the
    ''' DataTable property is read.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)

    ''' <summary>
    ''' Set only by the second constructor. When it is not Nothing, each SQL-running method switches
    ''' to the shared-command path.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Key captured by BeginUpdate and used by Update in its WHERE clause. Update replaces it with
    ''' the row's new UserId after it runs. Nothing means no update cycle has been started.
    ''' </summary>
    Private pkUserId As String = Nothing
    ''' <summary>
    ''' The column order in this and every other SELECT list here matches ordinals 0 to 17 as read
    ''' by AssignResult and BeginUpdate, so adding or moving a column means changing both the lists
    ''' and the mappers.
    ''' </summary>
    Private FSecurity_OnlineUserSA As String = "SELECT [UserId], [Password], " & _
                                          "[Email], [HP], [UserFullName], [Birthdate], [IDNumber], [Biometric], [ForgotPassword], " & _
                                          "[ForgotPasswordToken], [Suspended], [Active], [LastLogin], " & _
                                          "[CurrentFailedLoginAttempt], [CB], [CO], [MB], [MO] " & _
                                          "FROM [Security_OnlineUser];"
    ''' <summary>
    ''' {0} is replaced verbatim by a caller-supplied predicate. For example, "[UserId] LIKE 'a%'"
    ''' produces "... FROM [Security_OnlineUser] WHERE [UserId] LIKE 'a%';".
    ''' </summary>
    Private FSecurity_OnlineUserSAF As String = "SELECT [UserId], [Password], " & _
                                          "[Email], [HP], [UserFullName], [Birthdate], [IDNumber], [Biometric], [ForgotPassword], " & _
                                          "[ForgotPasswordToken], [Suspended], [Active], [LastLogin], " & _
                                          "[CurrentFailedLoginAttempt], [CB], [CO], [MB], [MO] " & _
                                          "FROM [Security_OnlineUser] WHERE {0};"
    ''' <summary>
    ''' String.Format fills {0} with the predicate and {1} with the row count. For example, Filter
    ''' "1=1" and NumberOfRows 5 produce "SELECT TOP 5 ... WHERE 1=1;".
    ''' </summary>
    Private FSecurity_OnlineUserSAFTOPN As String = "SELECT TOP {1} [UserId], [Password], " & _
                                          "[Email], [HP], [UserFullName], [Birthdate], [IDNumber], [Biometric], [ForgotPassword], " & _
                                          "[ForgotPasswordToken], [Suspended], [Active], [LastLogin], " & _
                                          "[CurrentFailedLoginAttempt], [CB], [CO], [MB], [MO] " & _
                                          "FROM [Security_OnlineUser] WHERE {0};"
    Private FSecurity_OnlineUserSK As String = "SELECT [UserId], [Password], " & _
                                          "[Email], [HP], [UserFullName], [Birthdate], [IDNumber], [Biometric], [ForgotPassword], " & _
                                          "[ForgotPasswordToken], [Suspended], [Active], [LastLogin], " & _
                                          "[CurrentFailedLoginAttempt], [CB], [CO], [MB], [MO] " & _
                                          "FROM [Security_OnlineUser] " & _
                                          "WHERE [UserId] = @pUserId;"
    ''' <summary>
    ''' A batch of INSERT followed by a SELECT on the same key. The reader's first result set is
    ''' therefore the row as stored, including anything the server filled in, and Insert loads that
    ''' row into Rows.
    ''' </summary>
    Private FSecurity_OnlineUserI As String = "INSERT INTO [Security_OnlineUser] ([UserId], [Password], " & _
                                          "[Email], [HP], [UserFullName], [Birthdate], [IDNumber], [Biometric], [ForgotPassword], " & _
                                          "[ForgotPasswordToken], [Suspended], [Active], [LastLogin], " & _
                                          "[CurrentFailedLoginAttempt], [CB], [CO], [MB], [MO]) VALUES " & _
                                          "(@pUserId, @pPassword, " & _
                                          "@pEmail, @pHP, @pUserFullName, @pBirthdate, @pIDNumber, @pBiometric, @pForgotPassword, " & _
                                          "@pForgotPasswordToken, @pSuspended, @pActive, @pLastLogin, " & _
                                          "@pCurrentFailedLoginAttempt, @pCB, @pCO, @pMB, @pMO); " & _
                                          "SELECT [UserId], [Password], " & _
                                          "[Email], [HP], [UserFullName], [Birthdate], [IDNumber], [Biometric], [ForgotPassword], " & _
                                          "[ForgotPasswordToken], [Suspended], [Active], [LastLogin], " & _
                                          "[CurrentFailedLoginAttempt], [CB], [CO], [MB], [MO] " & _
                                          "FROM [Security_OnlineUser] " & _
                                          "WHERE [UserId] = @pUserId;"
    ''' <summary>
    ''' The SELECT runs before the DELETE in the same batch, so DeleteByKey gets back the row as it
    ''' was just before removal.
    ''' </summary>
    Private FSecurity_OnlineUserD As String = "SELECT [UserId], [Password], " & _
                                              "[Email], [HP], [UserFullName], [Birthdate], [IDNumber], [Biometric], [ForgotPassword], " & _
                                              "[ForgotPasswordToken], [Suspended], [Active], [LastLogin], " & _
                                              "[CurrentFailedLoginAttempt], [CB], [CO], [MB], [MO] " & _
                                              "FROM [Security_OnlineUser] " & _
                                              "WHERE [UserId] = @pUserId; " & _
                                              "DELETE FROM [Security_OnlineUser] WHERE [UserId] = @pUserId;"
    ''' <summary>
    ''' The same predicate fills both {0} slots. The rows returned are therefore those the following
    ''' DELETE matches in the same batch.
    ''' </summary>
    Private FSecurity_OnlineUserDF As String = "SELECT [UserId], [Password], " & _
                                              "[Email], [HP], [UserFullName], [Birthdate], [IDNumber], [Biometric], [ForgotPassword], " & _
                                              "[ForgotPasswordToken], [Suspended], [Active], [LastLogin], " & _
                                              "[CurrentFailedLoginAttempt], [CB], [CO], [MB], [MO] " & _
                                              "FROM [Security_OnlineUser] " & _
                                              "WHERE {0}; " & _
                                              "DELETE FROM [Security_OnlineUser] " & _
                                              "WHERE {0};"
    ''' <summary>
    ''' Produces no result set, so AssignResult reads nothing and Truncate leaves Rows empty.
    ''' </summary>
    Private FSecurity_OnlineUserT As String = "TRUNCATE TABLE [Security_OnlineUser];"
    Private FSecurity_OnlineUserU As String = "UPDATE [Security_OnlineUser] SET [UserId] = @ppkUserId, [Password] = @pPassword, " & _
                                          "[Email] = @pEmail, [HP] = @pHP, [UserFullName] = @pUserFullName, [Birthdate] = @pBirthdate, " & _
                                          "[IDNumber] = @pIDNumber, [Biometric] = @pBiometric, [ForgotPassword] = @pForgotPassword, [ForgotPasswordToken] = @pForgotPasswordToken, " & _
                                          "[Suspended] = @pSuspended, [Active] = @pActive, [LastLogin] = @pLastLogin, " & _
                                          "[CurrentFailedLoginAttempt] = @pCurrentFailedLoginAttempt, [CB] = @pCB, [CO] = @pCO, " & _
                                          "[MB] = @pMB, [MO] = @pMO " & _
                                          "WHERE [UserId] = @pkUserId; " & _
                                          "SELECT [UserId], [Password], " & _
                                          "[Email], [HP], [UserFullName], [Birthdate], [IDNumber], [Biometric], [ForgotPassword], " & _
                                          "[ForgotPasswordToken], [Suspended], [Active], [LastLogin], " & _
                                          "[CurrentFailedLoginAttempt], [CB], [CO], [MB], [MO] " & _
                                          "FROM [Security_OnlineUser] " & _
                                          "WHERE [UserId] = @ppkUserId;"
    ''' <summary>
    ''' The SELECT comes first, so UpdateFilter returns the matching rows with their pre-update
    ''' values. {0} is the predicate for both statements, and {1} is a raw SET list such as
    ''' "[CurrentFailedLoginAttempt] = 0".
    ''' </summary>
    Private FSecurity_OnlineUserUF As String = "SELECT [UserId], [Password], " & _
                                          "[Email], [HP], [UserFullName], [Birthdate], [IDNumber], [Biometric], [ForgotPassword], " & _
                                          "[ForgotPasswordToken], [Suspended], [Active], [LastLogin], " & _
                                          "[CurrentFailedLoginAttempt], [CB], [CO], [MB], [MO] " & _
                                          "FROM [Security_OnlineUser] WHERE {0}; " & _
                                          "UPDATE [Security_OnlineUser] SET {1} WHERE {0};"

    ''' <summary>
    ''' Shortcut to the first row of the last result.
    ''' </summary>
    Public ReadOnly Property Row() As Security_OnlineUserRow
        Get
            ' List indexing throws ArgumentOutOfRangeException when Rows is empty, so check
            ' RowCount or a SUCCESS result before reading this.
            Return Rows(0)
        End Get
    End Property

    ''' <summary>
    ''' Number of rows loaded by the last query. BeginUpdate and Truncate leave it at 0.
    ''' </summary>
    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new typed DataTable from the current Rows on every read. Later changes to Rows do
    ''' not reach a table already returned.
    ''' </summary>
    Public ReadOnly Property Security_OnlineUserDataTable() As DataTable
        Get

            ' Column types mirror the row mapping: CurrentFailedLoginAttempt is Int32, Birthdate,
            ' LastLogin, CO and MO are DateTime, and the rest are String.
            Dim resTbl As New DataTable("Security_OnlineUser")
            resTbl.Columns.Add("UserId", GetType(System.String))
            resTbl.Columns.Add("Password", GetType(System.String))
            resTbl.Columns.Add("Email", GetType(System.String))
            resTbl.Columns.Add("HP", GetType(System.String))
            resTbl.Columns.Add("UserFullName", GetType(System.String))
            resTbl.Columns.Add("Birthdate", GetType(System.DateTime))
            resTbl.Columns.Add("IDNumber", GetType(System.String))
            resTbl.Columns.Add("Biometric", GetType(System.String))
            resTbl.Columns.Add("ForgotPassword", GetType(System.String))
            resTbl.Columns.Add("ForgotPasswordToken", GetType(System.String))
            resTbl.Columns.Add("Suspended", GetType(System.String))
            resTbl.Columns.Add("Active", GetType(System.String))
            resTbl.Columns.Add("LastLogin", GetType(System.DateTime))
            resTbl.Columns.Add("CurrentFailedLoginAttempt", GetType(System.Int32))
            resTbl.Columns.Add("CB", GetType(System.String))
            resTbl.Columns.Add("CO", GetType(System.DateTime))
            resTbl.Columns.Add("MB", GetType(System.String))
            resTbl.Columns.Add("MO", GetType(System.DateTime))
            ' Values are passed positionally to Rows.Add, so their order must follow the column
            ' order declared above.
            For Each Row As Security_OnlineUserRow In Rows
                resTbl.Rows.Add(Row.UserId, Row.Password, _
                                Row.Email, Row.HP, Row.UserFullName, Row.Birthdate, Row.IDNumber, Row.Biometric, Row.ForgotPassword, _
                                Row.ForgotPasswordToken, Row.Suspended, Row.Active, Row.LastLogin, _
                                Row.CurrentFailedLoginAttempt, Row.CB, Row.CO, Row.MB, Row.MO)
            Next
            ' The header list is rebuilt just before renaming, so it holds exactly one pair per
            ' column whenever ReplaceColumnName receives it.
            PrepareNewColName()
            ' The table with raw column names and the rename pairs go to ReplaceColumnName, and
            ' its result is returned unchanged.
            Return ReplaceColumnName(resTbl, SubColNameList)

        End Get
    End Property

    ''' <summary>
    ''' Fills SubColNameList with one (column, header) pair per table column, in table order. HP,
    ''' IDNumber, CB, CO, MB and MO get their capitals spaced apart; the other names are split at
    ''' word boundaries.
    ''' </summary>
    Public Sub PrepareNewColName()

        ' Clearing first stops repeated calls from piling up duplicate pairs.
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("UserId", "User Id"))
        SubColNameList.Add(New SubsColName("Password", "Password"))
        SubColNameList.Add(New SubsColName("Email", "Email"))
        SubColNameList.Add(New SubsColName("HP", "H P"))
        SubColNameList.Add(New SubsColName("UserFullName", "User Full Name"))
        SubColNameList.Add(New SubsColName("Birthdate", "Birthdate"))
        SubColNameList.Add(New SubsColName("IDNumber", "I D Number"))
        SubColNameList.Add(New SubsColName("Biometric", "Biometric"))
        SubColNameList.Add(New SubsColName("ForgotPassword", "Forgot Password"))
        SubColNameList.Add(New SubsColName("ForgotPasswordToken", "Forgot Password Token"))
        SubColNameList.Add(New SubsColName("Suspended", "Suspended"))
        SubColNameList.Add(New SubsColName("Active", "Active"))
        SubColNameList.Add(New SubsColName("LastLogin", "Last Login"))
        SubColNameList.Add(New SubsColName("CurrentFailedLoginAttempt", "Current Failed Login Attempt"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))

    End Sub

    ''' <summary>
    ''' Self-managed mode: each database call opens and closes its own connection from this string.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Shared mode: commands go through pSqlTransaction.SqlCmd. This class never opens, commits or
    ''' closes that object's connection or transaction.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

#End Region

#Region " Generated Methods "
    ''' <summary>
    ''' Reads every row of the table into Rows. The result is EMPTY for zero rows, SUCCESS
    ''' otherwise, and FAILED with the exception message if execution or reading throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Res As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            ' A fresh command with no parameters, bound to a new connection that this method alone
            ' owns and closes.
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FSecurity_OnlineUserSA
            ' Opening happens before the Try. A connection failure therefore propagates to the
            ' caller as an exception rather than a FAILED result, and LastExecutionResult keeps
            ' its previous value.
            Cmd.Connection.Open()
        Else
            ' The shared command keeps whatever text, type, timeout and parameters the previous
            ' call left, so each method resets all of them before executing.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_OnlineUserSA
        End If
        Try

            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clears parameters left by an earlier call on the same shared command, so none of
                ' them are sent with this parameterless query.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult replaces Rows and reports whether at least one row was read.
            Res.IsHasResult = AssignResult(Dr)
            ' On the self-managed path, closing the reader also closes the connection because of
            ' CommandBehaviour.
            Dr.Close()
            Dr = Nothing
            ' The status comes from Rows.Count, which AssignResult has just set.
            If Rows.Count = 0 Then
                Res.Result = RESULTTYPE.EMPTY
            Else
                Res.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' Rows may still hold rows AssignResult added before the failure, because it clears
            ' the list first and then adds one row at a time.
            If Dr IsNot Nothing Then Dr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try
        ' Only the self-managed path owns its connection and command. The shared ones stay open
        ' for later calls in the same transaction.
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Res
        Return Res
    End Function

    ''' <summary>
    ''' Loads the row with the given UserId into Rows, giving EMPTY when no row matches.
    ''' IsKeyAvailable and the self-managed branch of Update both call it.
    ''' </summary>
    Public Function GetDataByKey(ByVal pUserId As String) As ExecutionResult
        Dim Res As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FSecurity_OnlineUserSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_OnlineUserSK
        End If
        Try

            If SqlTransObj Is Nothing Then
                ' The key is sent as a typed VarChar parameter, not spliced into the text. Unlike
                ' Insert, a Nothing key is not mapped to DBNull here.
                Cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pUserId
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Index 0 addresses the new parameter only because the collection was just
                ' cleared.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pUserId
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows ends up with zero or more rows for this key, and IsHasResult tells the two
            ' cases apart.
            Res.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                Res.Result = RESULTTYPE.EMPTY
            Else
                Res.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Res
        Return Res
    End Function


    ''' <summary>
    ''' Runs a SELECT whose WHERE clause is the Filter text exactly as given. The text is spliced
    ''' into the SQL, not sent as a parameter, so the caller must supply a complete T-SQL predicate
    ''' with any literals already quoted.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Res As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            ' For example, Filter "[CurrentFailedLoginAttempt] > 3" produces "SELECT ... FROM
            ' [Security_OnlineUser] WHERE [CurrentFailedLoginAttempt] > 3;".
            Cmd.CommandText = String.Format(FSecurity_OnlineUserSAF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_OnlineUserSAF, Filter)
        End If
        Try

            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clearing matters even without parameters here, because the shared command may
                ' still carry those of a previous keyed call.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Res.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                Res.Result = RESULTTYPE.EMPTY
            Else
                Res.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Res
        Return Res
    End Function


    ''' <summary>
    ''' Same as GetDataFilter, but caps the result at NumberOfRows through TOP. A NumberOfRows of 0
    ''' returns no rows, so the result is EMPTY.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Int32) As ExecutionResult
        Dim Res As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            ' Argument order follows the placeholders: Filter fills {0} in the WHERE clause, and
            ' NumberOfRows fills {1} after TOP.
            Cmd.CommandText = String.Format(FSecurity_OnlineUserSAFTOPN, Filter, NumberOfRows)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_OnlineUserSAFTOPN, Filter, NumberOfRows)
        End If
        Try

            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows holds at most NumberOfRows rows. Without an ORDER BY, which rows are chosen is
            ' up to the server.
            Res.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                Res.Result = RESULTTYPE.EMPTY
            Else
                Res.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Res
        Return Res

    End Function

    ''' <summary>
    ''' Inserts one row from eighteen loosely typed values given in table column order, then loads
    ''' the stored row back into Rows. Any argument that is Nothing becomes SQL NULL. A value that
    ''' cannot convert to the parameter's declared SqlDbType makes execution throw, which is
    ''' reported as FAILED.
    ''' </summary>
    Public Function Insert(ByVal pUserId As Object, ByVal pPassword As Object, ByVal pEmail As Object, ByVal pHP As Object, ByVal pUserFullName As Object, ByVal pBirthdate As Object, ByVal pIDNumber As Object, ByVal pBiometric As Object, ByVal pForgotPassword As Object, ByVal pForgotPasswordToken As Object, ByVal pSuspended As Object, ByVal pActive As Object, ByVal pLastLogin As Object, ByVal pCurrentFailedLoginAttempt As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult

        Dim Res As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            ' The command text already contains the follow-up SELECT, so a single round trip both
            ' writes the row and returns it.
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FSecurity_OnlineUserI
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_OnlineUserI
        End If
        Try

            If SqlTransObj Is Nothing Then
                ' Parameters(i) refers to the parameter added just before it, so each Add must
                ' stay paired with its index. Inserting a new parameter in the middle would shift
                ' every later index.
                Cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                ' IIf evaluates both branches, which has no side effects here. It only swaps
                ' Nothing for DBNull.Value, which SqlClient sends as NULL.
                Cmd.Parameters(0).Value = IIf(pUserId Is Nothing, System.DBNull.Value, pUserId)
                Cmd.Parameters.Add("@pPassword", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = IIf(pPassword Is Nothing, System.DBNull.Value, pPassword)
                Cmd.Parameters.Add("@pEmail", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(pEmail Is Nothing, System.DBNull.Value, pEmail)
                Cmd.Parameters.Add("@pHP", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(pHP Is Nothing, System.DBNull.Value, pHP)
                Cmd.Parameters.Add("@pUserFullName", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = IIf(pUserFullName Is Nothing, System.DBNull.Value, pUserFullName)
                Cmd.Parameters.Add("@pBirthdate", SqlDbType.DateTime)
                Cmd.Parameters(5).Value = IIf(pBirthdate Is Nothing, System.DBNull.Value, pBirthdate)
                Cmd.Parameters.Add("@pIDNumber", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(pIDNumber Is Nothing, System.DBNull.Value, pIDNumber)
                Cmd.Parameters.Add("@pBiometric", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(pBiometric Is Nothing, System.DBNull.Value, pBiometric)
                Cmd.Parameters.Add("@pForgotPassword", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(pForgotPassword Is Nothing, System.DBNull.Value, pForgotPassword)
                Cmd.Parameters.Add("@pForgotPasswordToken", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(pForgotPasswordToken Is Nothing, System.DBNull.Value, pForgotPasswordToken)
                Cmd.Parameters.Add("@pSuspended", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(pSuspended Is Nothing, System.DBNull.Value, pSuspended)
                Cmd.Parameters.Add("@pActive", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = IIf(pActive Is Nothing, System.DBNull.Value, pActive)
                Cmd.Parameters.Add("@pLastLogin", SqlDbType.DateTime)
                Cmd.Parameters(12).Value = IIf(pLastLogin Is Nothing, System.DBNull.Value, pLastLogin)
                ' Declared as Int, matching the Int32 column type used in the DataTable property.
                Cmd.Parameters.Add("@pCurrentFailedLoginAttempt", SqlDbType.Int)
                Cmd.Parameters(13).Value = IIf(pCurrentFailedLoginAttempt Is Nothing, System.DBNull.Value, pCurrentFailedLoginAttempt)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(14).Value = IIf(pCB Is Nothing, System.DBNull.Value, pCB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(15).Value = IIf(pCO Is Nothing, System.DBNull.Value, pCO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(16).Value = IIf(pMB Is Nothing, System.DBNull.Value, pMB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(17).Value = IIf(pMO Is Nothing, System.DBNull.Value, pMO)
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The collection is cleared first so that indexes 0 to 17 line up with the
                ' parameters added below, as on the self-managed path.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pUserId Is Nothing, System.DBNull.Value, pUserId)
                SqlTransObj.SqlCmd.Parameters.Add("@pPassword", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pPassword Is Nothing, System.DBNull.Value, pPassword)
                SqlTransObj.SqlCmd.Parameters.Add("@pEmail", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pEmail Is Nothing, System.DBNull.Value, pEmail)
                SqlTransObj.SqlCmd.Parameters.Add("@pHP", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pHP Is Nothing, System.DBNull.Value, pHP)
                SqlTransObj.SqlCmd.Parameters.Add("@pUserFullName", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pUserFullName Is Nothing, System.DBNull.Value, pUserFullName)
                SqlTransObj.SqlCmd.Parameters.Add("@pBirthdate", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pBirthdate Is Nothing, System.DBNull.Value, pBirthdate)
                SqlTransObj.SqlCmd.Parameters.Add("@pIDNumber", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pIDNumber Is Nothing, System.DBNull.Value, pIDNumber)
                SqlTransObj.SqlCmd.Parameters.Add("@pBiometric", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pBiometric Is Nothing, System.DBNull.Value, pBiometric)
                SqlTransObj.SqlCmd.Parameters.Add("@pForgotPassword", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pForgotPassword Is Nothing, System.DBNull.Value, pForgotPassword)
                SqlTransObj.SqlCmd.Parameters.Add("@pForgotPasswordToken", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pForgotPasswordToken Is Nothing, System.DBNull.Value, pForgotPasswordToken)
                SqlTransObj.SqlCmd.Parameters.Add("@pSuspended", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pSuspended Is Nothing, System.DBNull.Value, pSuspended)
                SqlTransObj.SqlCmd.Parameters.Add("@pActive", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pActive Is Nothing, System.DBNull.Value, pActive)
                SqlTransObj.SqlCmd.Parameters.Add("@pLastLogin", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pLastLogin Is Nothing, System.DBNull.Value, pLastLogin)
                SqlTransObj.SqlCmd.Parameters.Add("@pCurrentFailedLoginAttempt", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pCurrentFailedLoginAttempt Is Nothing, System.DBNull.Value, pCurrentFailedLoginAttempt)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pCB Is Nothing, System.DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pCO Is Nothing, System.DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pMB Is Nothing, System.DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pMO Is Nothing, System.DBNull.Value, pMO)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' IsHasResult is True when the follow-up SELECT found the new row under pUserId.
            Res.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' SUCCESS here does not depend on Rows.Count, unlike the read methods. Any failing
            ' INSERT, such as a constraint violation, throws instead and produces FAILED.
            Res.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Res
        Return Res
    End Function

    ''' <summary>
    ''' Deletes the row with the given UserId and returns in Rows the row as it existed before
    ''' deletion. SUCCESS is reported whether or not a row matched; IsHasResult tells the two cases
    ''' apart.
    ''' </summary>
    Public Function DeleteByKey(ByVal pUserId As String) As ExecutionResult

        Dim Res As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FSecurity_OnlineUserD
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_OnlineUserD
        End If
        Try

            If SqlTransObj Is Nothing Then
                ' As in GetDataByKey, the key travels as a VarChar parameter and Nothing is passed
                ' as is.
                Cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pUserId
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pUserId
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult reads only the first result set, the SELECT. Closing the reader
            ' afterwards consumes the rest of the batch, including the DELETE.
            Res.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' A missing key still gives SUCCESS with an empty Rows. Only an exception yields
            ' FAILED.
            Res.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Res
        Return Res

    End Function


    ''' <summary>
    ''' Deletes every row matching a raw predicate and returns those rows in Rows as they were
    ''' beforehand. For example, Filter "[CurrentFailedLoginAttempt] &gt;= 5" removes and returns
    ''' each such row. SUCCESS is reported even when nothing matched.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Res As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            ' Format fills both {0} placeholders with the same Filter text, keeping the SELECT and
            ' the DELETE in step.
            Cmd.CommandText = String.Format(FSecurity_OnlineUserDF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_OnlineUserDF, Filter)
        End If
        Try

            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows holds the rows about to be deleted. The DELETE completes when the reader is
            ' closed on the next line.
            Res.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            Res.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Res
        Return Res
    End Function

    ''' <summary>
    ''' Empties the whole table with TRUNCATE TABLE. The statement returns no rows, so Rows is
    ''' cleared and IsHasResult is False even on success.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Res As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FSecurity_OnlineUserT
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_OnlineUserT
        End If
        Try

            If SqlTransObj Is Nothing Then
                ' ExecuteReader is used here only to keep the same flow as the other methods;
                ' there is no result set to read.
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Res.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' A failure, for example from permissions or from constraints that block TRUNCATE,
            ' arrives as an exception and gives FAILED.
            Res.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Res
        Return Res
    End Function

    ''' <summary>
    ''' First step of a read-modify-write cycle. It captures pUserId as the key Update will target,
    ''' then loads that row into UpdateRow instead of Rows. The result is EMPTY when no row has that
    ''' key, and UpdateRow is then a freshly constructed row.
    ''' </summary>
    Public Function BeginUpdate(ByVal pUserId As String) As ExecutionResult
        ' Stored before the query runs. Even when the lookup fails or finds nothing, a following
        ' Update still targets this key.
        pkUserId = pUserId
        Dim Res As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FSecurity_OnlineUserSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_OnlineUserSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pUserId
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pUserId
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows is cleared but not refilled, so after this call Row and RowCount show no data.
            Rows.Clear()
            ' A new object each time, so fields from a previously loaded user never carry over.
            UpdateRow = New Security_OnlineUserRow
            ' Stays EMPTY unless the loop reads a row. If more than one row came back, the values
            ' of the last one would remain in UpdateRow.
            Res.Result = RESULTTYPE.EMPTY
            While Dr.Read
                ' The mapping matches AssignResult line for line. UserId, Password, UserFullName,
                ' ForgotPassword, Suspended, Active, CB and CO are read without an IsDBNull check.
                ' The other columns map NULL to Nothing.
                UpdateRow.UserId = Dr.Item(0)
                UpdateRow.Password = Dr.Item(1)
                UpdateRow.Email = IIf(Dr.IsDBNull(2), Nothing, Dr.Item(2))
                UpdateRow.HP = IIf(Dr.IsDBNull(3), Nothing, Dr.Item(3))
                UpdateRow.UserFullName = Dr.Item(4)
                UpdateRow.Birthdate = IIf(Dr.IsDBNull(5), Nothing, Dr.Item(5))
                UpdateRow.IDNumber = IIf(Dr.IsDBNull(6), Nothing, Dr.Item(6))
                UpdateRow.Biometric = IIf(Dr.IsDBNull(7), Nothing, Dr.Item(7))
                UpdateRow.ForgotPassword = Dr.Item(8)
                UpdateRow.ForgotPasswordToken = IIf(Dr.IsDBNull(9), Nothing, Dr.Item(9))
                UpdateRow.Suspended = Dr.Item(10)
                UpdateRow.Active = Dr.Item(11)
                UpdateRow.LastLogin = IIf(Dr.IsDBNull(12), Nothing, Dr.Item(12))
                ' A NULL failure count becomes 0 rather than Nothing, so Update later writes 0
                ' back instead of NULL.
                If Dr.IsDBNull(13) Then
                    UpdateRow.CurrentFailedLoginAttempt = 0
                Else
                    UpdateRow.CurrentFailedLoginAttempt = Dr.Item(13)
                End If
                UpdateRow.CB = Dr.Item(14)
                UpdateRow.CO = Dr.Item(15)
                UpdateRow.MB = IIf(Dr.IsDBNull(16), Nothing, Dr.Item(16))
                UpdateRow.MO = IIf(Dr.IsDBNull(17), Nothing, Dr.Item(17))
                Res.Result = RESULTTYPE.SUCCESS
            End While
            ' On the self-managed path, closing the reader also closes the connection before the
            ' explicit Close below.
            Dr.Close()
            Dr = Nothing
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Res
        Return Res
    End Function

    ''' <summary>
    ''' Writes every field of UpdateRow back to the row whose key BeginUpdate captured. It then
    ''' reads the updated row into Rows and adopts its UserId as the new key. Without a prior
    ''' BeginUpdate it returns a fresh ExecutionResult and does not touch the database.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' Returns before any connection is opened, and LastExecutionResult is not updated on this
        ' path.
        If pkUserId = Nothing Then Return New ExecutionResult

        Dim Res As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FSecurity_OnlineUserU
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_OnlineUserU
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Only this branch calls GetDataByKey first. That call runs on its own connection
                ' and replaces Rows and LastExecutionResult, both of which are overwritten again
                ' below.
                GetDataByKey(pkUserId)
                ' @pkUserId is the old key used in the WHERE clause, and @ppkUserId is the new key
                ' taken from UpdateRow. For example, after BeginUpdate("u1") and setting
                ' UpdateRow.UserId to "u2", the batch updates WHERE [UserId] = 'u1', sets [UserId]
                ' = 'u2' and selects WHERE [UserId] = 'u2'.
                Cmd.Parameters.Add("@pkUserId", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pkUserId
                Cmd.Parameters.Add("@ppkUserId", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = UpdateRow.UserId
                Cmd.Parameters.Add("@pPassword", SqlDbType.VarChar)
                ' Required fields go in as they are, while nullable ones pass through the
                ' Nothing-to-DBNull swap. This mirrors which columns BeginUpdate reads with
                ' IsDBNull.
                Cmd.Parameters(2).Value = UpdateRow.Password
                Cmd.Parameters.Add("@pEmail", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(UpdateRow.Email Is Nothing, System.DBNull.Value, UpdateRow.Email)
                Cmd.Parameters.Add("@pHP", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = IIf(UpdateRow.HP Is Nothing, System.DBNull.Value, UpdateRow.HP)
                Cmd.Parameters.Add("@pUserFullName", SqlDbType.VarChar)
                Cmd.Parameters(5).Value = UpdateRow.UserFullName
                Cmd.Parameters.Add("@pBirthdate", SqlDbType.DateTime)
                Cmd.Parameters(6).Value = IIf(UpdateRow.Birthdate Is Nothing, System.DBNull.Value, UpdateRow.Birthdate)
                Cmd.Parameters.Add("@pIDNumber", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(UpdateRow.IDNumber Is Nothing, System.DBNull.Value, UpdateRow.IDNumber)
                Cmd.Parameters.Add("@pBiometric", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(UpdateRow.Biometric Is Nothing, System.DBNull.Value, UpdateRow.Biometric)
                Cmd.Parameters.Add("@pForgotPassword", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = UpdateRow.ForgotPassword
                Cmd.Parameters.Add("@pForgotPasswordToken", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(UpdateRow.ForgotPasswordToken Is Nothing, System.DBNull.Value, UpdateRow.ForgotPasswordToken)
                Cmd.Parameters.Add("@pSuspended", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = UpdateRow.Suspended
                Cmd.Parameters.Add("@pActive", SqlDbType.VarChar)
                Cmd.Parameters(12).Value = UpdateRow.Active
                Cmd.Parameters.Add("@pLastLogin", SqlDbType.DateTime)
                Cmd.Parameters(13).Value = IIf(UpdateRow.LastLogin Is Nothing, System.DBNull.Value, UpdateRow.LastLogin)
                Cmd.Parameters.Add("@pCurrentFailedLoginAttempt", SqlDbType.Int)
                ' Numbered 14 because @pkUserId took slot 0, which shifts every column parameter
                ' up by one compared with Insert.
                Cmd.Parameters(14).Value = IIf(CObj(UpdateRow.CurrentFailedLoginAttempt) Is Nothing, System.DBNull.Value, UpdateRow.CurrentFailedLoginAttempt)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(15).Value = UpdateRow.CB
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(16).Value = UpdateRow.CO
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(17).Value = IIf(UpdateRow.MB Is Nothing, System.DBNull.Value, UpdateRow.MB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(18).Value = IIf(UpdateRow.MO Is Nothing, System.DBNull.Value, UpdateRow.MO)
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared path adds the same 19 parameters in the same order but skips the
                ' GetDataByKey refresh.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkUserId
                SqlTransObj.SqlCmd.Parameters.Add("@ppkUserId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.UserId
                SqlTransObj.SqlCmd.Parameters.Add("@pPassword", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.Password
                SqlTransObj.SqlCmd.Parameters.Add("@pEmail", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.Email Is Nothing, System.DBNull.Value, UpdateRow.Email)
                SqlTransObj.SqlCmd.Parameters.Add("@pHP", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.HP Is Nothing, System.DBNull.Value, UpdateRow.HP)
                SqlTransObj.SqlCmd.Parameters.Add("@pUserFullName", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = UpdateRow.UserFullName
                SqlTransObj.SqlCmd.Parameters.Add("@pBirthdate", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.Birthdate Is Nothing, System.DBNull.Value, UpdateRow.Birthdate)
                SqlTransObj.SqlCmd.Parameters.Add("@pIDNumber", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.IDNumber Is Nothing, System.DBNull.Value, UpdateRow.IDNumber)
                SqlTransObj.SqlCmd.Parameters.Add("@pBiometric", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.Biometric Is Nothing, System.DBNull.Value, UpdateRow.Biometric)
                SqlTransObj.SqlCmd.Parameters.Add("@pForgotPassword", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = UpdateRow.ForgotPassword
                SqlTransObj.SqlCmd.Parameters.Add("@pForgotPasswordToken", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.ForgotPasswordToken Is Nothing, System.DBNull.Value, UpdateRow.ForgotPasswordToken)
                SqlTransObj.SqlCmd.Parameters.Add("@pSuspended", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = UpdateRow.Suspended
                SqlTransObj.SqlCmd.Parameters.Add("@pActive", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = UpdateRow.Active
                SqlTransObj.SqlCmd.Parameters.Add("@pLastLogin", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.LastLogin Is Nothing, System.DBNull.Value, UpdateRow.LastLogin)
                SqlTransObj.SqlCmd.Parameters.Add("@pCurrentFailedLoginAttempt", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(CObj(UpdateRow.CurrentFailedLoginAttempt) Is Nothing, System.DBNull.Value, UpdateRow.CurrentFailedLoginAttempt)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = UpdateRow.CB
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(16).Value = UpdateRow.CO
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(UpdateRow.MB Is Nothing, System.DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(UpdateRow.MO Is Nothing, System.DBNull.Value, UpdateRow.MO)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows receives the row from the trailing SELECT, looked up under the new key.
            Res.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' Follows the key change, so a second Update on the same UpdateRow targets the row by
            ' its new UserId. After the u1 to u2 example, pkUserId becomes "u2".
            pkUserId = UpdateRow.UserId
            ' SUCCESS even when no row had the old key. Check IsHasResult to see whether a row
            ' came back under the new key.
            Res.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Res
        Return Res
    End Function

    ''' <summary>
    ''' Runs a free-form UPDATE. Filter becomes the WHERE predicate of both the leading SELECT and
    ''' the UPDATE, and SetValues becomes the SET list. For example, Filter "[UserId] = 'u1'" with
    ''' SetValues "[CurrentFailedLoginAttempt] = 0" returns u1's row with its old count, then resets
    ''' the count to 0.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Res As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            ' Both strings are spliced into the SQL unchanged, so the caller quotes literals and
            ' uses the bracketed column names.
            Cmd.CommandText = String.Format(FSecurity_OnlineUserUF, Filter, SetValues)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_OnlineUserUF, Filter, SetValues)
        End If
        Try

            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows holds the pre-update values because the SELECT comes first. The UPDATE
            ' completes as the reader is closed.
            Res.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            Res.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Res
        Return Res
    End Function

    ''' <summary>
    ''' Copies every row staged in InsertRow into the table in one SqlBulkCopy operation. No result
    ''' set is read, so Rows is left as it was and IsHasResult is not set. CommandTimeout is not
    ''' applied here.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Res As New ExecutionResult
        Try
            Dim resTbl As New DataTable("Security_OnlineUser")
            ' Untyped columns default to String. SqlBulkCopy converts the values to the
            ' destination types, and without ColumnMappings it pairs columns by position, so this
            ' order must match the table's column order.
            resTbl.Columns.Add("UserId")
            resTbl.Columns.Add("Password")
            resTbl.Columns.Add("Email")
            resTbl.Columns.Add("HP")
            resTbl.Columns.Add("UserFullName")
            resTbl.Columns.Add("Birthdate")
            resTbl.Columns.Add("IDNumber")
            resTbl.Columns.Add("Biometric")
            resTbl.Columns.Add("ForgotPassword")
            resTbl.Columns.Add("ForgotPasswordToken")
            resTbl.Columns.Add("Suspended")
            resTbl.Columns.Add("Active")
            resTbl.Columns.Add("LastLogin")
            resTbl.Columns.Add("CurrentFailedLoginAttempt")
            resTbl.Columns.Add("CB")
            resTbl.Columns.Add("CO")
            resTbl.Columns.Add("MB")
            resTbl.Columns.Add("MO")
            For Each Row As Security_OnlineUserRow In InsertRow
                ' RowArray's elements fill the columns positionally, so their order must match the
                ' 18 columns added above. An empty InsertRow writes nothing and still reports
                ' SUCCESS.
                resTbl.Rows.Add(Row.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                ' Self-managed path: the Using blocks close the connection and dispose the copier
                ' even if WriteToServer throws.
                Using SqlCon As New SqlConnection(ConnectionString)
                    SqlCon.Open()
                    Using SqlBulk As New SqlBulkCopy(SqlCon)
                        SqlBulk.DestinationTableName = "Security_OnlineUser"
                        SqlBulk.WriteToServer(resTbl)
                    End Using
                    resTbl.Dispose()
                    Res.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Shared path: the copy runs on the SqlTrans object's connection and enlists in
                ' its transaction, so it commits or rolls back together with the other work done
                ' through that object.
                Using SqlBulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    SqlBulk.DestinationTableName = "Security_OnlineUser"
                    SqlBulk.WriteToServer(resTbl)
                End Using
                resTbl.Dispose()
                Res.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only after a successful copy. On failure the staged rows stay in InsertRow,
            ' so the call can be repeated.
            InsertRow.Clear()
        Catch ex As Exception
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = Res
        Return Res

    End Function

    ''' <summary>
    ''' Returns True when GetDataByKey finds a row with this UserId, meaning the key is already in
    ''' use, and False when none is found. As a side effect it replaces Rows and
    ''' LastExecutionResult.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pUserId As String) As Boolean
        Try
            Dim Res As ExecutionResult = GetDataByKey(pUserId)
            ' A query that failed inside GetDataByKey is caught there, so its outcome reaches this
            ' check through IsHasResult rather than as an exception.
            If Res.IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Rethrows unchanged. Only exceptions raised outside GetDataByKey's Try, such as a
            ' failure to open the connection, can reach this point.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Row mapper shared by every reading method except BeginUpdate. It clears Rows, turns each
    ''' reader row into a Security_OnlineUserRow by column ordinal, and returns True when at least
    ''' one row was read. Only the current result set is read; any later statements in the batch
    ''' finish when the caller closes the reader.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read
            Dim Row As New Security_OnlineUserRow
            ' Ordinals follow the column order of the SELECT lists above. Nullable columns become
            ' Nothing through IsDBNull, and the rest are assigned as read.
            Row.UserId = Dr.Item(0)
            Row.Password = Dr.Item(1)
            Row.Email = IIf(Dr.IsDBNull(2), Nothing, Dr.Item(2))
            Row.HP = IIf(Dr.IsDBNull(3), Nothing, Dr.Item(3))
            Row.UserFullName = Dr.Item(4)
            Row.Birthdate = IIf(Dr.IsDBNull(5), Nothing, Dr.Item(5))
            Row.IDNumber = IIf(Dr.IsDBNull(6), Nothing, Dr.Item(6))
            Row.Biometric = IIf(Dr.IsDBNull(7), Nothing, Dr.Item(7))
            Row.ForgotPassword = Dr.Item(8)
            Row.ForgotPasswordToken = IIf(Dr.IsDBNull(9), Nothing, Dr.Item(9))
            Row.Suspended = Dr.Item(10)
            Row.Active = Dr.Item(11)
            Row.LastLogin = IIf(Dr.IsDBNull(12), Nothing, Dr.Item(12))
            ' NULL becomes 0, the same as in BeginUpdate.
            If Dr.IsDBNull(13) Then
                Row.CurrentFailedLoginAttempt = 0
            Else
                Row.CurrentFailedLoginAttempt = Dr.Item(13)
            End If
            Row.CB = Dr.Item(14)
            Row.CO = Dr.Item(15)
            Row.MB = IIf(Dr.IsDBNull(16), Nothing, Dr.Item(16))
            Row.MO = IIf(Dr.IsDBNull(17), Nothing, Dr.Item(17))
            ' Each reader row produces its own new object, so no two entries in Rows share state.
            Rows.Add(Row)
        End While
        ' IsHasResult in every caller is exactly Rows.Count > 0 after this refill.
        If Rows.Count > 0 Then Return True Else Return False
    End Function


#End Region

End Class

#End Region
