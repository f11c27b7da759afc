Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' Wraps one table of KodeAgen/KodeRute pairs. Each data method takes one of the SQL templates
''' below and runs it either on a fresh connection built from ConnectionString or on the command of
''' a shared SqlTrans. It copies any rows the SQL returns into Rows through AssignResult and records
''' the outcome in LastExecutionResult. The instance keeps state between calls: Rows, UpdateRow and
''' the saved key are overwritten by later calls, so read them before making the next call.
''' </summary>
Public Class Administration_AgentRoute
    ''' <summary>
    ''' Used only when the instance was built without a SqlTrans. The transaction constructor never
    ''' sets it, so such an instance never opens its own connection.
    ''' </summary>
    Public ConnectionString                    As [String]                       = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the own-connection path. With CloseConnection, closing the
    ''' reader also closes the connection the method opened, so the explicit Connection.Close after
    ''' each call finds it already closed. The transaction path ignores this field, so the caller's
    ''' connection stays open.
    ''' </summary>
    Public CommandBehaviour                    As CommandBehavior                = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Set at the end of each data method that gets past opening its connection. Update's early
    ''' return does not touch it. IsKeyAvailable returns its own Boolean, but its inner GetDataByKey
    ''' call still sets this field.
    ''' </summary>
    Public LastExecutionResult                 As New ExecutionResult()
    ''' <summary>
    ''' Holds the result rows of the last statement read through AssignResult, which clears it
    ''' before reading. A call that returns nothing leaves it empty, and a call that fails mid-read
    ''' leaves it partly filled. BeginUpdate clears it and does not refill it.
    ''' </summary>
    Public Rows                                As New List(Of Administration_AgentRouteRow)()
    ''' <summary>
    ''' Holds the row read by BeginUpdate. The caller edits its fields, and Update writes them as
    ''' the new column values of the row found by the saved key.
    ''' </summary>
    Public UpdateRow                           As New Administration_AgentRouteRow()
    ''' <summary>
    ''' Queue of rows for BulkInsert. It is cleared only after a successful copy, so after a failure
    ''' the rows stay queued for another attempt.
    ''' </summary>
    Public InsertRow                           As New List(Of Administration_AgentRouteRow)()

    ''' <summary>
    ''' Rebuilt from scratch by PrepareNewColName each time the DataTable property is read.
    ''' </summary>
    Private SubColNameList                     As New List(Of SubsColName)()
    'Sql transaction object
    Private SqlTransObj                        As SqlTrans
    ''' <summary>
    ''' Together with pkKodeRute, this is the key of the row that Update targets. BeginUpdate sets
    ''' both before its query runs, so they are set even if no row is found. A successful Update
    ''' moves them to the values it wrote.
    ''' </summary>
    Private pkKodeAgen                         As [String]                       = Nothing
    Private pkKodeRute                         As [String]                       = Nothing

    'SQL Command initialization
    Private FAdministration_AgentRouteSA       As String = "SELECT [KodeAgen], [KodeRute] FROM [Administration_AgentRoute];"
    'Find SQL Command
    Private FAdministration_AgentRouteSAF      As String = "SELECT [KodeAgen], [KodeRute] FROM [Administration_AgentRoute] WHERE {0};"
    'Find Top(N) SQL Command
    Private FAdministration_AgentRouteSAFTOPN  As String = "SELECT TOP {1} [KodeAgen], [KodeRute] FROM [Administration_AgentRoute] WHERE {0};"
    'SQL Command select by key
    Private FAdministration_AgentRouteSK       As String = "SELECT [KodeAgen], [KodeRute] FROM [Administration_AgentRoute] WHERE [KodeAgen] = @pKodeAgen AND [KodeRute] = @pKodeRute;"
    'SQL Command Insert
    Private FAdministration_AgentRouteI        As String = "INSERT INTO [Administration_AgentRoute] ([KodeAgen], [KodeRute]) VALUES (@pKodeAgen, @pKodeRute); SELECT [KodeAgen], [KodeRute] FROM [Administration_AgentRoute] WHERE [KodeAgen] = @pKodeAgen AND [KodeRute] = @pKodeRute;"
    'SQL Command delete by key
    Private FAdministration_AgentRouteD        As String = "SELECT [KodeAgen], [KodeRute] FROM [Administration_AgentRoute] WHERE [KodeAgen] = @pKodeAgen AND [KodeRute] = @pKodeRute; DELETE FROM [Administration_AgentRoute] WHERE [KodeAgen] = @pKodeAgen AND [KodeRute] = @pKodeRute;" 
     'SQL Command delete by filter
    Private FAdministration_AgentRouteDF       As String = "SELECT [KodeAgen], [KodeRute] FROM [Administration_AgentRoute] WHERE {0}; DELETE FROM [Administration_AgentRoute] WHERE {0};"
    'SQL Command delete All
    Private FAdministration_AgentRouteT        As String = "TRUNCATE TABLE [Administration_AgentRoute];"
    'SQL Command update 
    Private FAdministration_AgentRouteU        As String = "UPDATE [Administration_AgentRoute] SET [KodeAgen] = @ppkKodeAgen, [KodeRute] = @ppkKodeRute WHERE [KodeAgen] = @pkKodeAgen AND [KodeRute] = @pkKodeRute; SELECT [KodeAgen], [KodeRute] FROM [Administration_AgentRoute] WHERE [KodeAgen] = @ppkKodeAgen AND [KodeRute] = @ppkKodeRute;"
     'SQL Command update by filter
    Private FAdministration_AgentRouteUF       As String = "SELECT [KodeAgen], [KodeRute] FROM [Administration_AgentRoute] WHERE {0}; UPDATE [Administration_AgentRoute] SET {1} WHERE {0};"


    'Get first record 
    Public ReadOnly Property Row() As Administration_AgentRouteRow
        Get
            ' Indexing an empty list throws ArgumentOutOfRangeException, so check RowCount or the
            ' last Result before reading this.
            Return DirectCast(Rows(0), Administration_AgentRouteRow)
        End Get
    End Property
    'Get Record
    Public Function GetRecord(ByVal i As Integer) As Administration_AgentRouteRow
        ' The index is zero-based and runs from 0 to RowCount - 1; any other value throws the same
        ' way as Row does.
        Return DirectCast(Rows(i), Administration_AgentRouteRow)
    End Function
    'Get Rows Count
    Public ReadOnly Property RowCount() As Integer
        Get
            ' Counts the rows from the last statement that filled Rows, not the rows in the
            ' database table.
            Return Rows.Count
        End Get
    End Property

    'Get Entity Data Table
    Public ReadOnly Property Administration_AgentRouteDataTable() As DataTable
        Get
            ' Builds a new table on every read. Later changes to Rows appear on the next read, but
            ' edits to the returned table never flow back into Rows.
            Dim DT As New DataTable("Administration_AgentRoute")
            DT.Columns.Add("KodeAgen", GetType([String]))
            DT.Columns.Add("KodeRute", GetType([String]))
            For Each R As Administration_AgentRouteRow In Rows
                Dim NewR As Object()
                ' ReDim with upper bound 1 gives two slots, indices 0 and 1, one for each column
                ' in the order added above.
                ReDim NewR(1)
                NewR(0) = R.KodeAgen
                NewR(1) = R.KodeRute

                DT.Rows.Add(NewR)
            Next
            ' The caption list is refreshed before the rename. Each entry pairs a column name with
            ' its caption, for example KodeAgen with "Kode Agen".
            PrepareNewColName()
            Return Common.ReplaceColumnName(DT, SubColNameList)
        End Get
    End Property
     
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodeAgen","Kode Agen"))
        SubColNameList.Add(New SubsColName("KodeRute","Kode Rute"))
    End Sub
    'Constructor
    Public Sub New(ByVal pConnectionString As String)
        ' Own-connection mode: every data method opens and closes a separate connection from this
        ' string.
        ConnectionString = pConnectionString
    End Sub
    ''' <summary>
    ''' Transaction mode: every method reuses SqlTransObj.SqlCmd and replaces its text and
    ''' parameters each time. No method here opens, closes or disposes that connection; commit and
    ''' rollback stay with whoever owns the SqlTrans.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj   = pSqlTransaction
    End Sub
    'Get Data based on sql statement specified on FAdministration_AgentRouteSA variable
    Public Function GetData() As ExecutionResult
        Dim ExResult     As New ExecutionResult()
        Dim SqlCom       As SqlClient.SqlCommand = Nothing
        Dim Dr           As SqlDataReader = Nothing

        ' The connection is opened here, outside the Try below. A failure to open therefore raises
        ' to the caller instead of coming back as a FAILED result, and the same holds in every
        ' method built on this pattern.
        If SqlTransObj Is Nothing Then
            SqlCom = New SqlClient.SqlCommand()
            'Set connection
            SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
            'Set command type as text
            SqlCom.CommandType = CommandType.Text
            'Set command timeout
            SqlCom.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlCom.CommandText = FAdministration_AgentRouteSA
            'Open connection 
            SqlCom.Connection.Open()

        Else
            'Set command type as text
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            'Set command timeout
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentRouteSA
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCom.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command still carries the parameters of the previous call. Clearing
                ' them keeps stale entries off this parameterless statement.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' AssignResult replaces Rows with every row in the table and reports whether any came
            ' back.
            ExResult.IsHasResult = AssignResult(Dr)

            Dr.Close()
            Dr = Nothing
            ' EMPTY versus SUCCESS is decided from Rows, so an empty table is not treated as a
            ' failure.
            If Rows.Count = 0 Then
                ExResult.Result = RESULTTYPE.EMPTY
            Else
                ExResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ExResult.MessageException = ex.Message
            ' Rows may be partly filled at this point, for example when a NULL in either column
            ' stops AssignResult mid-read.
            If Dr IsNot Nothing Then Dr.Close()
            ExResult.Result = RESULTTYPE.FAILED
        End Try
        ' Only a connection made here is closed and disposed. In transaction mode SqlCom is never
        ' created.
        If SqlTransObj Is Nothing Then
            SqlCom.Connection.Close()
            SqlCom.Dispose()
        End If
        LastExecutionResult = ExResult
        Return ExResult

    End Function
    'Get Data based on sql statement specified on FAdministration_AgentRouteSK variable
    Public Function GetDataByKey(ByVal pKodeAgen As String, ByVal pKodeRute As String) As ExecutionResult
        Dim ExResult As New ExecutionResult()
        Dim SqlCom As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        ' Same setup as GetData, but with the by-key statement, which needs an exact match on both
        ' columns.
        If SqlTransObj Is Nothing Then
            SqlCom = New SqlClient.SqlCommand()
            'Set connection
            SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
            'Set command type as text
            SqlCom.CommandType = CommandType.Text
            'Set command timeout
            SqlCom.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlCom.CommandText = FAdministration_AgentRouteSK
            'Open connection 
            SqlCom.Connection.Open()

        Else
            'Set command type as text
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            'Set command timeout
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentRouteSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                'Set command paramater Parameter pKodeAgen
                SqlCom.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                ' Parameters are addressed by position in the order they are added: 0 for
                ' @pKodeAgen and 1 for @pKodeRute. A Nothing argument is passed as is, not turned
                ' into DBNull as Insert does, so the parameter has no value, SQL Server rejects
                ' the call and the result is FAILED.
                SqlCom.Parameters(0).Value = pKodeAgen
                'Set command paramater Parameter pKodeRute
                SqlCom.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlCom.Parameters(1).Value = pKodeRute
            
                Dr = SqlCom.ExecuteReader(CommandBehaviour)
            Else
                ' Clearing first keeps indexes 0 and 1 pointing at the two parameters added below
                ' rather than at ones left by an earlier call.
                SqlTransObj.SqlCmd.Parameters.Clear()
                'Set command paramater Parameter pKodeAgen
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeAgen
                'Set command paramater Parameter pKodeRute
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = pKodeRute
            
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' A key match fills Rows with that row, which is what IsKeyAvailable relies on.
            ExResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                ExResult.Result = RESULTTYPE.EMPTY
            Else
                ExResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExResult.MessageException = ex.Message
            ExResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCom.Connection.Close()
            SqlCom.Dispose()
        End If
        LastExecutionResult = ExResult
        Return ExResult

    End Function
    'Find on Administration_AgentRoute based on mandatory constraint Filter
    Public Function GetDataFilter(ByVal Filter As [String]) As ExecutionResult
        Dim ExResult As New ExecutionResult()
        Dim SqlCom As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        ' Filter becomes the whole WHERE condition through String.Format. For example, "[KodeAgen]
        ' = 'A1'" yields "... WHERE [KodeAgen] = 'A1';". It is inserted as SQL text, so quoting
        ' and column names must already be written as SQL. An empty Filter leaves nothing after
        ' WHERE, and the statement fails with FAILED.
        If SqlTransObj Is Nothing Then
            SqlCom = New SqlClient.SqlCommand()
            'Set connection
            SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
            'Set command type as text
            SqlCom.CommandType = CommandType.Text
            'Set command timeout
            SqlCom.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlCom.CommandText = String.Format(FAdministration_AgentRouteSAF, Filter)
            'Open connection 
            SqlCom.Connection.Open()

        Else
            'Set command type as text
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            'Set command timeout
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_AgentRouteSAF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCom.ExecuteReader(CommandBehaviour)
            Else
                ' Clears parameters left by earlier calls; the filter text carries its own values.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                ExResult.Result = RESULTTYPE.EMPTY
            Else
                ExResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExResult.MessageException = ex.Message
            ExResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCom.Connection.Close()
            SqlCom.Dispose()
        End If
        LastExecutionResult = ExResult
        Return ExResult

    End Function
    'Find on Administration_AgentRoute based on mandatory constraint Filter and also the top N Records
    Public Function GetDataFilterTopN(ByVal Filter As [String], ByVal NumberOfRows As Integer) As ExecutionResult
        Dim ExResult As New ExecutionResult()
        Dim SqlCom As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        ' Filter fills {0} and NumberOfRows fills {1}. For example, ("[KodeRute] = 'R1'", 5)
        ' yields "SELECT TOP 5 ... WHERE [KodeRute] = 'R1';". With no ORDER BY, the server chooses
        ' which N matching rows come back.
        If SqlTransObj Is Nothing Then
            SqlCom = New SqlClient.SqlCommand()
            'Set connection
            SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
            'Set command type as text
            SqlCom.CommandType = CommandType.Text
            'Set command timeout
            SqlCom.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlCom.CommandText = String.Format(FAdministration_AgentRouteSAFTOPN, Filter, NumberOfRows)
            'Open connection 
            SqlCom.Connection.Open()

        Else
            'Set command type as text
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            'Set command timeout
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_AgentRouteSAFTOPN, Filter, NumberOfRows)
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCom.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' TOP 0 returns no rows, so a NumberOfRows of 0 ends as EMPTY.
            If Rows.Count = 0 Then
                ExResult.Result = RESULTTYPE.EMPTY
            Else
                ExResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExResult.MessageException = ex.Message
            ExResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCom.Connection.Close()
            SqlCom.Dispose()
        End If
        LastExecutionResult = ExResult
        Return ExResult

    End Function
    'Insert Data on Administration_AgentRoute
    Public Function Insert(ByVal pKodeAgen As Object, ByVal pKodeRute As Object) As ExecutionResult
        Dim ExResult As New ExecutionResult()
        Dim SqlCom As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        ' The statement inserts the pair and then selects it back by the same values, so a
        ' successful call leaves Rows holding the new row.
        If SqlTransObj Is Nothing Then
            SqlCom = New SqlClient.SqlCommand()
            'Set connection
            SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
            'Set command type as text
            SqlCom.CommandType = CommandType.Text
            'Set command timeout
            SqlCom.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlCom.CommandText = FAdministration_AgentRouteI
            'Open connection 
            SqlCom.Connection.Open()

        Else

            'Set command type as text
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            'Set command timeout
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentRouteI
        End If

        Try
            If SqlTransObj Is Nothing Then
                'Set command paramater Parameter pKodeAgen
                SqlCom.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                ' Nothing becomes DBNull, so the column is written as NULL. A NULL value then
                ' matches nothing in the follow-up SELECT, because "= NULL" is not true, so
                ' IsHasResult comes back False even though the insert ran.
                SqlCom.Parameters(0).Value = IIf((pKodeAgen Is Nothing), DBNull.Value, pKodeAgen)
                'Set command paramater Parameter pKodeRute
                SqlCom.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlCom.Parameters(1).Value = IIf((pKodeRute Is Nothing), DBNull.Value, pKodeRute)

                Dr = SqlCom.ExecuteReader(CommandBehaviour)
            Else
                ' Cleared so the two key parameters land at positions 0 and 1.
                SqlTransObj.SqlCmd.Parameters.Clear()

                'Set command paramater Parameter pKodeAgen
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf((pKodeAgen Is Nothing), DBNull.Value, pKodeAgen)
                'Set command paramater Parameter pKodeRute
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf((pKodeRute Is Nothing), DBNull.Value, pKodeRute)

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' SUCCESS does not depend on the select-back finding the row; check IsHasResult or
            ' Rows for that.
            ExResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            ExResult.MessageException = ex.Message
            If Dr IsNot Nothing Then Dr.Close()
            ' This method closes its own connection inside the catch and only disposes it after
            ' the Try. The other methods close and dispose together after the Try.
            If SqlTransObj Is Nothing Then SqlCom.Connection.Close()
            ExResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCom.Dispose()
        End If
        LastExecutionResult = ExResult
        Return ExResult

    End Function
    'Delete on Administration_AgentRoute based on key
    Public Function DeleteByKey(ByVal pKodeAgen As String, ByVal pKodeRute As String) As ExecutionResult
        Dim ExResult As New ExecutionResult()
        Dim SqlCom As SqlClient.SqlCommand = Nothing
        Dim Dr     As SqlDataReader = Nothing

        ' The statement selects the matching rows before deleting them. Rows therefore ends up
        ' holding what was removed, and IsHasResult shows whether anything matched.
        If SqlTransObj Is Nothing Then
            SqlCom = New SqlClient.SqlCommand()
            'Set connection
            SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
            'Set command type as text
            SqlCom.CommandType = CommandType.Text
            'Set command timeout
            SqlCom.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlCom.CommandText = FAdministration_AgentRouteD
            'Open connection 
            SqlCom.Connection.Open()

        Else
            'Set command type as text
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            'Set command timeout
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentRouteD
        End If

        Try
            If SqlTransObj Is Nothing Then
                'Set paramater Parameter pKodeAgen
                SqlCom.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                ' As in GetDataByKey, a Nothing argument leaves the parameter without a value, and
                ' the call ends FAILED.
                SqlCom.Parameters(0).Value = pKodeAgen
                'Set paramater Parameter pKodeRute
                SqlCom.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlCom.Parameters(1).Value = pKodeRute
                Dr = SqlCom.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                'Set paramater Parameter pKodeAgen
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeAgen
                'Set paramater Parameter pKodeRute
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = pKodeRute
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' SUCCESS is set even when no row matched; IsHasResult False marks that case.
            ExResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            ExResult.MessageException = ex.Message
            If Dr IsNot Nothing Then Dr.Close()
            ExResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCom.Connection.Close()
            SqlCom.Dispose()
        End If
        LastExecutionResult = ExResult
        Return ExResult

    End Function
    'Delete based on mandatory constraint Filter
    Public Function DeleteFilter(ByVal Filter As [String]) As ExecutionResult
        Dim ExResult As New ExecutionResult()
        Dim SqlCom As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        ' Filter fills both {0} slots, so the same condition picks the rows reported and the rows
        ' deleted. For example, "[KodeAgen] = 'A1'" first reports and then removes every route of
        ' that agent code.
        If SqlTransObj Is Nothing Then
            SqlCom = New SqlClient.SqlCommand()
            'Set connection
            SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
            'Set command type as text
            SqlCom.CommandType = CommandType.Text
            'Set command timeout
            SqlCom.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlCom.CommandText = String.Format(FAdministration_AgentRouteDF, Filter)

            'Open connection 
            SqlCom.Connection.Open()

        Else
            'Set command type as text
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            'Set command timeout
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_AgentRouteDF, Filter)

        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCom.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows holds the rows as they were just before the delete.
            ExResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ExResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExResult.MessageException = ex.Message
            ExResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCom.Connection.Close()
            SqlCom.Dispose()
        End If
        LastExecutionResult = ExResult
        Return ExResult

    End Function
    'Delete All on Administration_AgentRoute
    Public Function Truncate() As ExecutionResult
        Dim ExResult As New ExecutionResult()
        Dim SqlCom As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        ' TRUNCATE returns no rows, so on success AssignResult only clears Rows and IsHasResult is
        ' False.
        If SqlTransObj Is Nothing Then
            SqlCom = New SqlClient.SqlCommand()
            'Set connection
            SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
            'Set command type as text
            SqlCom.CommandType = CommandType.Text
            'Set command timeout
            SqlCom.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlCom.CommandText = FAdministration_AgentRouteT
            'Open connection 
            SqlCom.Connection.Open()

        Else
            'Set command type as text
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            'Set command timeout
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentRouteT
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' Runs through ExecuteReader like the other methods, so the same reader close and
                ' connection cleanup apply.
                Dr = SqlCom.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ExResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExResult.MessageException = ex.Message
            ExResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCom.Connection.Close()
            SqlCom.Dispose()
        End If
        LastExecutionResult = ExResult
        Return ExResult

    End Function
    'Begin Update by get old data from database 
    Public Function BeginUpdate(ByVal pKodeAgen As String, ByVal pKodeRute As String) As ExecutionResult
        ' The key is stored before the query, so Update targets it even when this lookup finds
        ' nothing or fails.
        pkKodeAgen = pKodeAgen
        pkKodeRute = pKodeRute
        Dim ExResult As New ExecutionResult()
        Dim SqlCom As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlCom = New SqlClient.SqlCommand()
            'Set connection
            SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
            'Set command type as text
            SqlCom.CommandType = CommandType.Text
            'Set command timeout
            SqlCom.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlCom.CommandText = FAdministration_AgentRouteSK
            'Open connection 
            SqlCom.Connection.Open()

        Else
            'Set command type as text
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            'Set command timeout
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentRouteSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                'Set command paramater Parameter pKodeAgen
                SqlCom.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlCom.Parameters(0).Value = pKodeAgen
                'Set command paramater Parameter pKodeRute
                SqlCom.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlCom.Parameters(1).Value = pKodeRute
            
                Dr = SqlCom.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                'Set command paramater Parameter pKodeAgen
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeAgen
                'Set command paramater Parameter pKodeRute
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = pKodeRute
            
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows is cleared and not refilled; the found row goes only into UpdateRow. UpdateRow
            ' is replaced with a new row so values from an earlier BeginUpdate do not carry over.
            Rows.Clear()
            UpdateRow = New Administration_AgentRouteRow()
            ' Starts at EMPTY and turns SUCCESS on the first row read. If several rows came back,
            ' the last one read would be left in UpdateRow.
            ExResult.Result = RESULTTYPE.EMPTY
            While Dr.Read()
                ' A NULL in either column makes this cast throw, and the method ends with FAILED.
                UpdateRow.KodeAgen = CType(Dr(0), [String])
                UpdateRow.KodeRute = CType(Dr(1), [String])
                ExResult.Result = RESULTTYPE.SUCCESS
            End While
            Dr.Close()
            Dr = Nothing
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExResult.MessageException = ex.Message
            ExResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCom.Connection.Close()
            SqlCom.Dispose()
        End If
        LastExecutionResult = ExResult
        Return ExResult

    End Function
    'Update Administration_AgentRoute based on key
    Public Function Update() As ExecutionResult
        ' For a String, "= Nothing" is also true for "", so an empty saved key part returns early
        ' too. The early return skips the database and leaves LastExecutionResult as it was.
        If pkKodeAgen = Nothing Then
            Return New ExecutionResult()
        End If
        If pkKodeRute = Nothing Then
            Return New ExecutionResult()
        End If
        Dim ExResult As New ExecutionResult()
        Dim SqlCom As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlCom = New SqlClient.SqlCommand()
            'Set connection
            SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
            'Set command type as text
            SqlCom.CommandType = CommandType.Text
            'Set command timeout
            SqlCom.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlCom.CommandText = FAdministration_AgentRouteU
            'Open connection 
            SqlCom.Connection.Open()

        Else
            'Set command type as text
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            'Set command timeout
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentRouteU
        End If

        Try
            If SqlTransObj Is Nothing Then

                ' Only on the own-connection path, this re-reads the row on a separate connection,
                ' which replaces Rows and LastExecutionResult before the update runs. Both are
                ' overwritten again below.
                Me.GetDataByKey(pkKodeAgen, pkKodeRute)

                'Set command paramater  Key Parameter pKodeAgen
                SqlCom.Parameters.Add("@pkKodeAgen", SqlDbType.VarChar)
                ' The old key goes into the @pk parameters at positions 0 and 1 and is what the
                ' WHERE matches. The values from UpdateRow go into the @ppk parameters at
                ' positions 2 and 3 and become the new column values.
                SqlCom.Parameters(0).Value = pkKodeAgen
                'Set command paramater  Key Parameter pKodeRute
                SqlCom.Parameters.Add("@pkKodeRute", SqlDbType.VarChar)
                SqlCom.Parameters(1).Value = pkKodeRute

                'Set command paramater Key [KodeAgen]
                SqlCom.Parameters.Add("@ppkKodeAgen", SqlDbType.VarChar)
                SqlCom.Parameters(2).Value = UpdateRow.KodeAgen
                'Set command paramater Key [KodeRute]
                SqlCom.Parameters.Add("@ppkKodeRute", SqlDbType.VarChar)
                SqlCom.Parameters(3).Value = UpdateRow.KodeRute

                Dr = SqlCom.ExecuteReader(CommandBehaviour)
               
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
   
                'Set Parameter paramater  Key Parameter pKodeAgen
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeAgen
                'Set Parameter paramater  Key Parameter pKodeRute
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = pkKodeRute

                'Set command paramater Key [KodeAgen]
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.KodeAgen
                'Set command paramater Key [KodeRute]
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.KodeRute

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' The trailing SELECT reads back by the new values, so Rows holds the row as written.
            ' For example, after BeginUpdate("A1","R1") and setting UpdateRow.KodeRute = "R2",
            ' Rows ends with A1/R2.
            ExResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' Saving the new values as the key lets a second Update find the row under its changed
            ' key. These lines run even when the WHERE matched nothing.
            pkKodeAgen = UpdateRow.KodeAgen
            pkKodeRute = UpdateRow.KodeRute

            ' SUCCESS does not mean a row changed; IsHasResult False shows that no row exists
            ' under the new values.
            ExResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExResult.MessageException = ex.Message
            ExResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCom.Connection.Close()
            SqlCom.Dispose()
        End If
        LastExecutionResult = ExResult
        Return ExResult

    End Function
    'Update field based on mandatory constraint Filter
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim ExResult As New ExecutionResult()
        Dim SqlCom As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        ' Filter fills {0} in the WHERE of both the SELECT and the UPDATE, and SetValues fills {1}
        ' after SET. For example, ("[KodeAgen] = 'A1'", "[KodeRute] = 'R9'") moves every route of
        ' A1 to R9.
        If SqlTransObj Is Nothing Then
            SqlCom = New SqlClient.SqlCommand()
            'Set connection
            SqlCom.Connection = New SqlClient.SqlConnection(ConnectionString)
            'Set command type as text
            SqlCom.CommandType = CommandType.Text
            'Set command timeout
            SqlCom.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlCom.CommandText = String.Format(FAdministration_AgentRouteUF, Filter, SetValues)
            'Open connection 
            SqlCom.Connection.Open()

        Else
            'Set command type as text
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            'Set command timeout
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            'Set command statement
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_AgentRouteUF, Filter, SetValues)
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCom.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' The SELECT runs first, so Rows holds the matching rows with their values from before
            ' the update, not after.
            ExResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ExResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExResult.MessageException = ex.Message
            ExResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCom.Connection.Close()
            SqlCom.Dispose()
        End If
        LastExecutionResult = ExResult
        Return ExResult

    End Function
    'Insert Record in bulk mode using sqlBuldCopy
    Public Function BulkInsert() As ExecutionResult
        Dim ExResult As New ExecutionResult()
        Try
            ' The columns are added without a type, which DataTable treats as String. No column
            ' mappings are set, so SqlBulkCopy copies by position, and each RowArray must list
            ' KodeAgen then KodeRute.
            Dim DTInsert As New DataTable("Administration_AgentRoute")
            DTInsert.Columns.Add("KodeAgen")
            DTInsert.Columns.Add("KodeRute")
            For Each R As Administration_AgentRouteRow In InsertRow
                ' A RowArray with more values than the two columns makes Rows.Add throw, and the
                ' whole method ends FAILED with InsertRow kept.
                DTInsert.Rows.Add(R.RowArray)
            Next

            If SqlTransObj Is Nothing Then

                ' Own connection without a transaction, so the copied rows commit as soon as
                ' WriteToServer finishes.
                Using CONN As New SqlClient.SqlConnection(ConnectionString)
                    CONN.Open()
                    Using sqlBC As New SqlBulkCopy(CONN)
                        sqlBC.DestinationTableName = "Administration_AgentRoute"
                        sqlBC.WriteToServer(DTInsert)

                    End Using
                    DTInsert.Dispose()

                    ExResult.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Uses the shared connection and transaction, so the copy commits or rolls back
                ' with the caller's other work.
                Using sqlBC As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    sqlBC.DestinationTableName = "Administration_AgentRoute"
                    sqlBC.WriteToServer(DTInsert)

                End Using
                DTInsert.Dispose()
                ExResult.Result = RESULTTYPE.SUCCESS

            End If
            ' Reached only after a successful copy, so the queue empties only when its rows are
            ' written.
            InsertRow.Clear()

        Catch ex As Exception
            ' Only Result and the message are set here; Rows and IsHasResult are left as they
            ' were.
            ExResult.MessageException = ex.Message
            ExResult.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = ExResult

        Return ExResult

    End Function
    'Check if the key is exist 
    Public Function IsKeyAvailable(ByVal pKodeAgen As String, ByVal pKodeRute As String) As Boolean
        Dim Result As Boolean = False
        Try
            ' Goes through GetDataByKey, so Rows and LastExecutionResult are replaced as a side
            ' effect, and a matching row is left in Rows.
            Dim KeyResult As ExecutionResult = GetDataByKey(pKodeAgen, pKodeRute)
            If KeyResult.IsHasResult = True Then
                Result = True
            Else
                Result = False
            End If

        Catch ex As Exception
            ' GetDataByKey traps query errors itself, so the only errors that reach here come from
            ' outside its Try, such as a failure to open the connection.
            Throw
        End Try

        Return Result
    End Function
    'Assign From Reader to Rows
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        ' Called by each method that runs a statement, except BeginUpdate and BulkInsert. Clearing
        ' first means every call replaces Rows rather than appending to it.
        Rows.Clear()
        Dim Result As Boolean = False
        While Dr.Read()
            Dim R As New Administration_AgentRouteRow
            ' Columns are read by position 0 and 1, which matches the column order in every SELECT
            ' template above. A NULL value makes the cast throw InvalidCastException, which leaves
            ' the rows read before it in Rows.
            R.KodeAgen = CType(Dr(0), [String])
            R.KodeRute = CType(Dr(1), [String])
            Rows.Add(R)
        End While
        ' The returned flag becomes IsHasResult in each caller: True exactly when at least one row
        ' was read.
        If Rows.Count > 0 Then Result = True Else Result = False
        Return Result
    End Function

End Class
