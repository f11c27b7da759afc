Imports System.Data.SqlClient
Public Class Administration_Status
    ''' <summary>
    ''' Used only when no SqlTrans was supplied; each data method opens a new SqlConnection with
    ''' this string and closes it before returning.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Applied only on the connection-string path. With CloseConnection, closing the reader also
    ''' closes its connection, so the later Connection.Close call finds it already closed, which
    ''' SqlConnection allows.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Every data method overwrites this with the ExecutionResult it returns, so it always reflects
    ''' the most recent call on this instance.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Filled by AssignResult from the first result set of the last command that used it. Each such
    ''' call clears it first, so it never mixes rows from two calls.
    ''' </summary>
    Public Rows As New List(Of Administration_StatusRow)

    ''' <summary>
    ''' Shortcut for the first fetched row. List indexing throws ArgumentOutOfRangeException when
    ''' Rows is empty, so check RowCount or the returned RESULTTYPE first.
    ''' </summary>
    Public ReadOnly Property Row As Administration_StatusRow
        Get
            Return Rows(0)
        End Get
    End Property

    Public ReadOnly Property RowCount As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new typed DataTable on every read, so changes made to the returned table never
    ''' reach Rows.
    ''' </summary>
    Public ReadOnly Property Administration_StatusDataTable As DataTable
        Get
            Dim Result As New DataTable("Administration_Status")

            ' Column order and types follow the six SELECT columns. The two date columns are typed
            ' DateTime so date values keep their type in the table.
            Result.Columns.Add("KodeStatus", GetType(System.String))
            Result.Columns.Add("NamaStatus", GetType(System.String))
            Result.Columns.Add("CB", GetType(System.String))
            Result.Columns.Add("CO", GetType(System.DateTime))
            Result.Columns.Add("MB", GetType(System.String))
            Result.Columns.Add("MO", GetType(System.DateTime))

            For Each R As Administration_StatusRow In Rows
                ' Array positions must match the column order added above: KodeStatus, NamaStatus,
                ' CB, CO, MB, MO.
                Result.Rows.Add(New Object() {R.KodeStatus, R.NamaStatus, R.CB, _
                R.CO, R.MB, R.MO})
            Next
            ' Rebuilds the header list before ReplaceColumnName reads it, because SubColNameList
            ' is shared instance state.
            PrepareNewColName()
            Return ReplaceColumnName(Result, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Pairs each database column name with a display header that has spaces in it, for example
    ''' "KodeStatus" becomes "Kode Status". The list is cleared first, so repeated calls leave
    ''' exactly six pairs instead of piling up duplicates.
    ''' </summary>
    Public Sub PrepareNewColName()
        'Clear
        SubColNameList.Clear()

            SubColNameList.Add(New SubsColName("KodeStatus", "Kode Status"))
            SubColNameList.Add(New SubsColName("NamaStatus", "Nama Status"))
            SubColNameList.Add(New SubsColName("CB", "C B"))
            SubColNameList.Add(New SubsColName("CO", "C O"))
            SubColNameList.Add(New SubsColName("MB", "M B"))
            SubColNameList.Add(New SubsColName("MO", "M O"))

    End Sub

    ''' <summary>
    ''' Standalone mode: SqlTransObj stays Nothing, so each call opens, uses and closes its own
    ''' connection.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode: every command runs on the SqlCmd held by the given SqlTrans. This class
    ''' never opens, closes or disposes that connection, so the caller controls commit, rollback and
    ''' cleanup.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Acts as the mode switch checked by every data method. Nothing selects the per-call
    ''' connection path; any other value routes work through the shared command.
    ''' </summary>
    Dim SqlTransObj As SqlTrans

    'Generate SQL Fetch
    Private FAdministration_StatusSA As String = "SELECT [KodeStatus], [NamaStatus], [CB], [CO], [MB], [MO] FROM [Administration_Status];"
    ''' <summary>
    ''' {0} is filled in with the caller's Filter text exactly as given, so Filter must be a valid
    ''' SQL boolean expression, for example "[NamaStatus] LIKE 'A%'".
    ''' </summary>
    Private FAdministration_StatusSAF As String = "SELECT [KodeStatus], [NamaStatus], [CB], [CO], [MB], [MO] FROM [Administration_Status] WHERE {0};"
    ''' <summary>
    ''' {1} takes the row limit and {0} the filter. For example, Filter "[CB] = 'x'" with 5 rows
    ''' gives "SELECT TOP 5 ... WHERE [CB] = 'x';".
    ''' </summary>
    Private FAdministration_StatusSAFTOPN As String = "SELECT TOP {1} [KodeStatus], [NamaStatus], [CB], [CO], [MB], [MO] FROM [Administration_Status] WHERE {0};"
    ''' <summary>
    ''' Key lookup, used by GetDataByKey and BeginUpdate. The insert statement below ends with the
    ''' same key SELECT, so AssignResult reads back the stored row, including any values the server
    ''' filled in.
    ''' </summary>
    Private FAdministration_StatusSK As String = "SELECT [KodeStatus], [NamaStatus], [CB], [CO], [MB], [MO] FROM [Administration_Status] WHERE [KodeStatus] = @pKodeStatus;"

    'Generate SQL Insert
    Private FAdministration_StatusI As String = "INSERT INTO [Administration_Status] ([KodeStatus], [NamaStatus], [CB], [CO], [MB], [MO]) VALUES (@pKodeStatus," & _
    " @pNamaStatus, @pCB, @pCO, @pMB, @pMO); SELECT [KodeStatus], [NamaStatus], [CB], [CO], [MB], [MO] FROM [Administration_Status] WHERE [KodeStatus] = @p" & _
    "KodeStatus;"

    'Generate SQL Delete
    Private FAdministration_StatusD As String = "SELECT [KodeStatus], [NamaStatus], [CB], [CO], [MB], [MO] FROM [Administration_Status] WHERE [KodeStat" & _
    "us] = @pKodeStatus; DELETE FROM [Administration_Status] WHERE [KodeStatus] = @pKodeStatus;"
    ''' <summary>
    ''' The SELECT runs before the DELETE, and the key-based delete statement above follows the same
    ''' order. The only result set returned is therefore the rows about to be removed, and
    ''' AssignResult puts them in Rows. The {0} filter is used in both statements, so both affect
    ''' the same rows.
    ''' </summary>
    Private FAdministration_StatusDF As String = "SELECT [KodeStatus], [NamaStatus], [CB], [CO], [MB], [MO] FROM [Administration_Status] WHERE {0}; DE" & _
    "LETE FROM [Administration_Status] WHERE {0};"

    'Generate SQL Truncate and bulk copy

    Private FAdministration_StatusT As String = "TRUNCATE TABLE [Administration_Status];"
    Private FAdministration_StatusU As String = "UPDATE [Administration_Status] SET [KodeStatus] = @ppkKodeStatus, [NamaStatus] = @pNamaStatus, [CB] =" & _
    " @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [KodeStatus] = @pkKodeStatus; SELECT [KodeStatus], [NamaS" & _
    "tatus], [CB], [CO], [MB], [MO] FROM [Administration_Status] WHERE [KodeStatus] = @ppkKodeStatus;"
    ''' <summary>
    ''' {0} is the WHERE text and {1} the raw SET list. The SELECT runs before the UPDATE, so Rows
    ''' ends up holding values from before the change.
    ''' </summary>
    Private FAdministration_StatusUF As String = "SELECT [KodeStatus], [NamaStatus], [CB], [CO], [MB], [MO] FROM [Administration_Status] WHERE {0}; UPD" & _
    "ATE [Administration_Status] SET {1} WHERE {0};"
    ''' <summary>
    ''' Reads the whole table into Rows. The result is EMPTY when no rows came back, SUCCESS when at
    ''' least one did, and FAILED with the exception message when the query throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDR As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_StatusSA
            SqlCmd.Connection.Open()
        Else
            ' In transaction mode the shared command is reconfigured on every call, because the
            ' previous call's text and timeout are still on it.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_StatusSA
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clears parameters left on the shared command by an earlier keyed call, which
                ' this parameterless query does not use.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' AssignResult fills Rows, and its True or False becomes IsHasResult, which is the
            ' same test as the Rows.Count check below.
            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing

            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            ' Closes the reader if it was opened before the failure, so the shared connection is
            ' not left with an open reader that would block the next command.
            If SqlDR IsNot Nothing Then SqlDR.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        ' Only the connection this method created is closed and disposed. The transaction's
        ' command must stay usable for later calls.
        If (SqlTransObj Is Nothing) Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Fetches at most the single row whose KodeStatus equals pKodeStatus, passed as a VarChar
    ''' parameter. EMPTY means no such key exists.
    ''' </summary>
    Public Function GetDataByKey(ByVal pKodeStatus As System.String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDR As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_StatusSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_StatusSK
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
                ' The value is set by position, so it must follow the Add order above. The same
                ' holds for every Parameters(n) in this class.
                SqlCmd.Parameters(0).Value = pKodeStatus

                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeStatus

                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing

            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If SqlDR IsNot Nothing Then SqlDR.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Runs the filtered SELECT and reports EMPTY or SUCCESS the same way GetData does. The filter
    ''' is plain SQL text, so callers must put quotes around string literals themselves.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDR As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FAdministration_StatusSAF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_StatusSAF, Filter)
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing

            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If SqlDR IsNot Nothing Then SqlDR.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Same as GetDataFilter, but the server returns at most NumberOfRows rows.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDR As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FAdministration_StatusSAFTOPN, Filter, NumberOfRows)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_StatusSAFTOPN, Filter, NumberOfRows)
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing

            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If SqlDR IsNot Nothing Then SqlDR.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    ''' Inserts one row and reads it back. Each argument that is Nothing is sent as DBNull, so the
    ''' column stores SQL NULL. CO and MO are sent as DateTime and the others as VarChar.
    ''' </summary>
    Public Function Insert(ByVal pKodeStatus As Object, ByVal pNamaStatus As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDR As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_StatusI
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_StatusI
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
                ' IIf evaluates both branches and returns Object, which is fine here because both
                ' branches are plain values with no side effects.
                SqlCmd.Parameters(0).Value = IIf(pKodeStatus Is Nothing, DBNull.Value, pKodeStatus)
                SqlCmd.Parameters.Add("@pNamaStatus", SqlDbType.VarChar)
                SqlCmd.Parameters(1).Value = IIf(pNamaStatus Is Nothing, DBNull.Value, pNamaStatus)
                SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlCmd.Parameters(2).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlCmd.Parameters(3).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlCmd.Parameters(4).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlCmd.Parameters(5).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeStatus Is Nothing, DBNull.Value, pKodeStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pNamaStatus Is Nothing, DBNull.Value, pNamaStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' IsHasResult is True when the read-back SELECT found the new row. SUCCESS below only
            ' means no exception was thrown.
            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDR IsNot Nothing Then SqlDR.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Deletes by key. Because the statement selects before deleting, Rows receives the removed row
    ''' and IsHasResult tells whether anything matched. A key that matches nothing still returns
    ''' SUCCESS, with IsHasResult False.
    ''' </summary>
    Public Function DeleteByKey(ByVal pKodeStatus As System.String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDR As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_StatusD
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_StatusD
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
                SqlCmd.Parameters(0).Value = pKodeStatus

                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeStatus

                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDR IsNot Nothing Then SqlDR.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Deletes every row matching Filter. The rows are captured in Rows first, so the caller can
    ''' see exactly what was removed.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDR As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FAdministration_StatusDF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_StatusDF, Filter)
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDR IsNot Nothing Then SqlDR.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' TRUNCATE returns no result set, so AssignResult just empties Rows and IsHasResult comes back
    ''' False even on SUCCESS.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDR As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_StatusT
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_StatusT
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDR IsNot Nothing Then SqlDR.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Working copy of a row for the BeginUpdate and Update pair. The caller edits its fields
    ''' between the two calls, and Update writes them back.
    ''' </summary>
    Public UpdateRow As New Administration_StatusRow
    ''' <summary>
    ''' Key of the row being edited, recorded by BeginUpdate. Update uses it as the WHERE value,
    ''' then moves it to the new key after a successful write.
    ''' </summary>
    Dim pkKodeStatus As String = Nothing
    ''' <summary>
    ''' First half of an edit. It records the key and loads the matching row into UpdateRow instead
    ''' of Rows. The result is EMPTY when the key is not found, in which case UpdateRow keeps its
    ''' fresh empty values, and SUCCESS when a row was loaded.
    ''' </summary>
    Public Function BeginUpdate(ByVal pKodeStatus As System.String) As ExecutionResult
        Me.pkKodeStatus = pKodeStatus

        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDR As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_StatusSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_StatusSK
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
                SqlCmd.Parameters(0).Value = pKodeStatus

                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeStatus

                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows is emptied but not refilled here; the fetched values go only to UpdateRow.
            Rows.Clear()
            ' A fresh UpdateRow is made, so fields from an earlier edit cannot leak into this one.
            UpdateRow = New Administration_StatusRow
            Result.Result = RESULTTYPE.EMPTY

            While SqlDR.Read
            ' KodeStatus is read with no DBNull check, so the key column is expected to be
            ' non-null. The other columns map DBNull to Nothing.
            UpdateRow.KodeStatus = SqlDR(0)
            UpdateRow.NamaStatus = IIf(SqlDR.IsDBNull(1), Nothing, SqlDR(1))
            UpdateRow.CB = IIf(SqlDR.IsDBNull(2), Nothing, SqlDR(2))
            UpdateRow.CO = IIf(SqlDR.IsDBNull(3), Nothing, SqlDR(3))
            UpdateRow.MB = IIf(SqlDR.IsDBNull(4), Nothing, SqlDR(4))
            UpdateRow.MO = IIf(SqlDR.IsDBNull(5), Nothing, SqlDR(5))
            Result.Result = RESULTTYPE.SUCCESS
            End While


            SqlDR.Close()
            SqlDR = Nothing

        Catch ex As Exception
            If SqlDR IsNot Nothing Then SqlDR.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Second half of an edit. It writes every field of UpdateRow to the row identified by
    ''' pkKodeStatus, including a changed KodeStatus, and then reads the row back into Rows under
    ''' its new key.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' When no key was recorded by BeginUpdate, it returns a new ExecutionResult without
        ' contacting the database.
        If pkKodeStatus = Nothing Then Return New ExecutionResult

        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDR As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_StatusU
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_StatusU
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                ' In standalone mode the stored row is first loaded into Rows on a separate
                ' connection. AssignResult below then replaces Rows with the row as it reads after
                ' the update.
                GetDataByKey(pkKodeStatus)

                ' Both key parameters are needed: @pkKodeStatus selects the existing row and
                ' @ppkKodeStatus carries the value to write, so the key can be renamed.
                SqlCmd.Parameters.Add("@pkKodeStatus", SqlDbType.VarChar)
                SqlCmd.Parameters(0).Value = pkKodeStatus
                SqlCmd.Parameters.Add("@ppkKodeStatus", SqlDbType.VarChar)
                SqlCmd.Parameters(1).Value = UpdateRow.KodeStatus
                SqlCmd.Parameters.Add("@pNamaStatus", SqlDbType.VarChar)
                SqlCmd.Parameters(2).Value = IIf(UpdateRow.NamaStatus Is Nothing, DBNull.Value, UpdateRow.NamaStatus)
                SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlCmd.Parameters(3).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlCmd.Parameters(4).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlCmd.Parameters(5).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlCmd.Parameters(6).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeStatus
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeStatus
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.NamaStatus Is Nothing, DBNull.Value, UpdateRow.NamaStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing
            ' Moves the tracked key to the value just written, so a second Update call without a
            ' new BeginUpdate still targets the same row. On failure this line is skipped and the
            ' old key is kept.
            pkKodeStatus = UpdateRow.KodeStatus

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDR IsNot Nothing Then SqlDR.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' SetValues is inserted verbatim after SET, for example "[NamaStatus] = 'Y'". With Filter
    ''' "[KodeStatus] = 'X'" this gives "SELECT ... WHERE [KodeStatus] = 'X'; UPDATE
    ''' [Administration_Status] SET [NamaStatus] = 'Y' WHERE [KodeStatus] = 'X';".
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlDR As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            SqlCmd = New SqlCommand
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FAdministration_StatusUF, Filter, SetValues)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_StatusUF, Filter, SetValues)
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows holds the values from before the update, because the SELECT runs first.
            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlDR IsNot Nothing Then SqlDR.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    ''' Queue of rows for BulkInsert. Callers add rows here, and the list is cleared only after a
    ''' successful write, so failed rows stay queued for another attempt.
    ''' </summary>
    Public InsertRow As New List(Of Administration_StatusRow)
    ''' <summary>
    ''' Sends all queued rows to the server in one SqlBulkCopy operation instead of one INSERT per
    ''' row. It uses a new connection in standalone mode, or the transaction's connection and
    ''' transaction object otherwise.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As New ExecutionResult

        Try
            Dim DT As New DataTable("Administration_Status")
            ' These columns are untyped, so they default to String. No ColumnMappings are set, so
            ' SqlBulkCopy matches source columns to the destination table by ordinal position, and
            ' this order must match the table's column order.
            DT.Columns.Add("KodeStatus")
            DT.Columns.Add("NamaStatus")
            DT.Columns.Add("CB")
            DT.Columns.Add("CO")
            DT.Columns.Add("MB")
            DT.Columns.Add("MO")

            For Each R As Administration_StatusRow In InsertRow
                ' RowArray must yield values in the same six-column order as the columns above.
                DT.Rows.Add(R.RowArray)
            Next

            If (SqlTransObj Is Nothing) Then
                Using SqlCon As New SqlConnection(ConnectionString)
                    SqlCon.Open()
                    Using SqlBulk As New SqlBulkCopy(SqlCon)
                        SqlBulk.DestinationTableName = "Administration_Status"
                        SqlBulk.WriteToServer(DT)
                    End Using
                    DT.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' The transaction object is passed so that the copied rows commit or roll back
                ' together with the caller's other work.
                Using SqlBulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    SqlBulk.DestinationTableName = "Administration_Status"
                    SqlBulk.WriteToServer(DT)
                End Using
                DT.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
            End If
            InsertRow.Clear()
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = Result
        Return Result
    End Function


    ''' <summary>
    ''' Returns True when a row with this key already exists, judged by whether GetDataByKey read
    ''' one back. As a side effect, Rows and LastExecutionResult are replaced.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pKodeStatus As System.String) As Boolean
        Try
            If GetDataByKey(pKodeStatus).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Rethrows unchanged. GetDataByKey already turns query errors into a FAILED result, so
            ' this only sees exceptions raised outside its own handling.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Maps each reader row to a new row object by column position 0 to 5, following the SELECT
    ''' column order used by every statement in this class. DBNull becomes Nothing, except for
    ''' KodeStatus, which is assigned directly. Only the first result set is read, which is why the
    ''' delete and filtered update statements put their SELECT first.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        Rows.Clear()

        While Dr.Read
            Dim R As New Administration_StatusRow
            R.KodeStatus = Dr(0)
            R.NamaStatus = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            R.CB = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
            R.CO = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            R.MB = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            R.MO = IIf(Dr.IsDBNull(5), Nothing, Dr(5))

            Rows.Add(R)
        End While

        ' True exactly when at least one row was read. Callers store this as IsHasResult.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Header pairs rebuilt by PrepareNewColName each time the DataTable property is read.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
End Class
